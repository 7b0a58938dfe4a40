' Runs IronCAD as an unattended batch worker. When the first document window opens, it reads a
' command file from the temp folder and dispatches on that file's first line to a print, 2D
' export, 3D export, 3D import or linked-scene relinking routine, then exits the application. Each
' routine reads its settings from the same StreamReader in a fixed line order, then takes every
' remaining line as one input file, or, for UPDATE_SOURCE, one semicolon-separated record.
' Progress and errors are appended to a report file in the temp folder that InitSelf clears at
' startup. DeInitSelf turns off the add-in's own load-on-startup registry flag.
Imports System.Windows.Forms
Imports interop
Imports interop.ICApiIronCAD
Imports ICAPI = interop.ICApiIronCAD

''' <summary>
''' COM-created add-in server driven through IZAddinServer. InitSelf must run first because it
''' captures m_cICapp, which every routine below uses directly, through casts to setup and document
''' interfaces, or late-bound.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> <System.Runtime.InteropServices.ProgId("IPROBatchAddIn.IPROBatchMgr")> <System.Runtime.InteropServices.Guid("FF0833D8-0DE3-48BF-800C-F36740EF432A")> Public Class IPROBatchMgr
	Implements ICApiIronCAD.IZAddinServer

	''' <summary>
	''' Set once a command file starts being processed. DocumentWithFrameOpened returns early while
	''' it is True, so the batch cannot start a second time in the same session.
	''' </summary>
	Private m_bAddIninElaboration As Boolean

	''' <summary>
	''' Becomes live once InitSelf assigns the application to it, which activates every Handles
	''' method below. Setting it to Nothing detaches all of them at once.
	''' </summary>
	Public WithEvents m_cAppEvents As ICApiIronCAD.ZAppEventsObj
	''' <summary>
	''' The running IronCAD instance taken from the add-in site. It stays set for the whole session
	''' and is shared by all routines.
	''' </summary>
	Private m_cICapp As ICApiIronCAD.IZBaseApp

	''' <summary>
	''' Clears the previous session's report before logging anything, so the report only covers this
	''' run. The assignment to m_cAppEvents is a COM interface cast; if it fails, the failure is
	''' logged and no event handler ever runs, so no batch is started.
	''' </summary>
	Public Sub InitSelf(piAddinSite As ICApiIronCAD.ZAddinSite) Implements ICApiIronCAD.IZAddinServer.InitSelf
		' Start of Standard code
		Me.DeleteBatchReport()

		Me.AddMessageToReport(CStr(Now) & "     IronCAD Started in Batch Mode in InitSelf")

		m_cICapp = piAddinSite.Application
		Try
			m_cAppEvents = m_cICapp
		Catch ex As Exception
			Me.AddMessageToReport(CStr(Now) & "     <<IronCAD Exception in DocumentWithFrameOpened>> Exception: " & ex.Message)
		End Try
		' End of standard code
	End Sub

	''' <summary>
	''' Called when IronCAD unloads the add-in. If the registry key is missing, DisableAddin throws
	''' and the handler detach that follows is not reached.
	''' </summary>
	Public Sub DeInitSelf() Implements ICApiIronCAD.IZAddinServer.DeInitSelf
		Dim strAppName As String
		Dim strReleaseVersion As String

		' The registry product name is built from the whole part of the API version, for
		' example "18.1" or "18.6" becomes "IRONCAD 18.0".
		strReleaseVersion = CStr(Int(Val(m_cICapp.ApiVersion))) & ".0"
		strAppName = "IRONCAD " & strReleaseVersion

		'disable the addin if deinitself (this is because in Batch mode)
		DisableAddin(strAppName)

		' Detaches the event handlers after the registry flag has been cleared.
		m_cAppEvents = Nothing

	End Sub

	''' <summary>
	''' Entry point of the batch, triggered by a document window opening. Handlers are detached
	''' first, so documents the batch itself opens cannot re-enter here. The command file is
	''' %TEMP%\IPROBatchCommand.dat. Whether or not it exists, the application is told to exit
	''' afterwards, so a launch without a command file ends at once.
	''' </summary>
	Public Sub DocumentWithFrameOpened(piNewDoc As ICApiIronCAD.IZDoc) Handles m_cAppEvents.DocumentWithFrameOpened
		Try
			Me.AddMessageToReport(CStr(Now) & "     IronCAD Started in Batch Mode in DocumentWithFrameOpened")

			m_cAppEvents = Nothing

			If m_bAddIninElaboration = True Then Exit Sub

			Dim strCommandFile As String
			strCommandFile = My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchCommand.dat"

			If My.Computer.FileSystem.FileExists(strCommandFile) = True Then
				' Set before parsing, so the guard above stays closed for the whole run.
				m_bAddIninElaboration = True
				ParseBatchCMDFile(strCommandFile)
				' Exit runs after ParseBatchCMDFile returns. That routine catches exceptions from
				' its dispatch, so a failing batch still closes IronCAD.
				m_cICapp.Exit()
			Else
				m_cICapp.Exit()
			End If

		Catch ex As Exception
			Me.AddMessageToReport(CStr(Now) & "     <<IronCAD Exception in DocumentWithFrameOpened>> Exception: " & ex.Message)
		End Try
	End Sub

	''' <summary>
	''' This handler and the ones below exist only to satisfy their Handles clauses and do nothing.
	''' They stop receiving events once m_cAppEvents is cleared.
	''' </summary>
	Public Sub DocumentCreated(piNewDoc As ICApiIronCAD.IZDoc) Handles m_cAppEvents.DocumentCreated

	End Sub

	Public Sub ActiveDocChanged(piNewDoc As ICApiIronCAD.IZDoc) Handles m_cAppEvents.ActiveDocChanged


	End Sub

	Public Sub AppDestroyNotify() Handles m_cAppEvents.AppDestroyNotify


	End Sub

	Public Sub DocumentClosed(strFileName As String) Handles m_cAppEvents.DocumentClosed


	End Sub

	Public Sub DocumentLoaded(strFileTitle As String, strFilePath As String) Handles m_cAppEvents.DocumentLoaded


	End Sub

	Public Sub DocumentOpened(piNewDoc As ICApiIronCAD.IZDoc) Handles m_cAppEvents.DocumentOpened


	End Sub

	Public Sub DocumentPreClose(piNewDoc As ICApiIronCAD.IZDoc) Handles m_cAppEvents.DocumentPreClose

	End Sub

	''' <summary>
	''' Sets LoadOnStartup to the DWORD 1 under the current user's IronCAD application key for this
	''' add-in; DisableAddin writes 0 to the same value. An empty product name does nothing. The key
	''' is opened writable; if it does not exist, OpenSubKey returns Nothing and SetValue throws,
	''' with no handler here.
	''' </summary>
	Public Sub EnableAddin(strApp As String)
		If strApp <> "" Then
			Dim Mykey As Microsoft.Win32.RegistryKey
			Dim sRegLocation As String

			' Visual Basic does not treat a backslash as an escape character, so each doubled
			' backslash stays as two characters in the key path.
			sRegLocation = "Software\\IronCAD\\" & strApp & "\\Applications\\IronPROXT_BAM"
			Mykey = My.Computer.Registry.CurrentUser.OpenSubKey(sRegLocation, True)
			Mykey.SetValue("LoadOnStartup", 1, Microsoft.Win32.RegistryValueKind.DWord)
			Mykey.Close()
		End If
	End Sub

	''' <summary>
	''' Mirror of EnableAddin, writing 0 so the add-in is not loaded at the next startup. It follows
	''' the same rules for an empty name and a missing key.
	''' </summary>
	Public Sub DisableAddin(strApp As String)
		If strApp <> "" Then
			Dim Mykey As Microsoft.Win32.RegistryKey
			Dim sRegLocation As String

			sRegLocation = "Software\\IronCAD\\" & strApp & "\\Applications\\IronPROXT_BAM"
			Mykey = My.Computer.Registry.CurrentUser.OpenSubKey(sRegLocation, True)
			Mykey.SetValue("LoadOnStartup", 0, Microsoft.Win32.RegistryValueKind.DWord)
			Mykey.Close()
		End If
	End Sub

	''' <summary>
	''' Reads the command name from the first line and upper-cases it, so the match ignores case. It
	''' then hands the same reader, now positioned on the second line, to the matching routine. An
	''' unknown name runs nothing. An empty file makes ReadLine return Nothing, so ToUpper throws
	''' and the catch logs the error. The reader uses the system's default ANSI code page.
	''' </summary>
	Private Sub ParseBatchCMDFile(strCommandFile As String)
		Me.AddMessageToReport(CStr(Now) & "     IronCAD Started in Batch Mode in ParseBatchCMDFile: " & strCommandFile)
		Dim cStreamReader As System.IO.StreamReader
		Dim strCommand As String
		Try
			cStreamReader = New System.IO.StreamReader(strCommandFile, System.Text.Encoding.Default)

			strCommand = cStreamReader.ReadLine()
			Select Case strCommand.ToUpper()
				Case "PRINT"
					ParsePrintCMDFile(cStreamReader)
				Case "CHANGE_SOURCE"
					ParseChangeSourceCMDFile(cStreamReader)
				Case "EXPORT2D"
					ParseExport2DCMDFile(cStreamReader)
				Case "EXPORT3D"
					ParseExport3DCMDFile(cStreamReader)
				Case "IMPORT3D"
					ParseImport3DCMDFile(cStreamReader)
				Case "UPDATE_SOURCE"
					ParseUpdateSourceCMDFile(cStreamReader)
			End Select
			cStreamReader.Close()
		Catch ex As Exception
			Me.AddMessageToReport(CStr(Now) & "     <<IronCAD Stopped in ParseBatchCMDFile>> Exception: " & ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Typed-interface variant of the print routine. It reads the same eight header lines as
	''' ParsePrintCMDFile, then for each listed drawing optionally exports every sheet to PDF and
	''' prints the whole document through IZPrintControl. Unlike ParsePrintCMDFile, it passes the
	''' printer index from the file unchanged and sets the print range to all sheets.
	''' </summary>
	Private Sub ParsePrintCMDFileICAPI(cStreamReader As System.IO.StreamReader)
		Dim setting As ICAPI.IZBaseAppSetups
		Dim strFileNameToPrint As String

		Dim lPrinterIndex As Integer
		Dim lCopies As Integer
		Dim lPrintMode As Integer
		Dim bScaletofit As Boolean
		Dim lPrintQuality As Integer
		Dim bFitScale As Boolean
		Dim bZeroWidthPrint As Boolean

		Try
			' SilentMode is switched on through the setups interface of the same application
			' object. It is set again after every sheet and every document below.
			setting = m_cICapp
			setting.SilentMode = True

			' Header order: printer index, a file-name line, print quality, print method, copies,
			' scale-to-fit, fit-scale (used here as the export-PDF switch), zero-width lines. Val
			' yields 0 for non-numeric text. CBool accepts True/False or numbers and throws on
			' anything else; the outer catch logs that throw, and it ends the routine.
			lPrinterIndex = Val(cStreamReader.ReadLine())
			strFileNameToPrint = cStreamReader.ReadLine()
			lPrintQuality = Val(cStreamReader.ReadLine())
			lPrintMode = Val(cStreamReader.ReadLine())
			lCopies = Val(cStreamReader.ReadLine())

			bScaletofit = CBool(cStreamReader.ReadLine())
			bFitScale = CBool(cStreamReader.ReadLine())
			bZeroWidthPrint = CBool(cStreamReader.ReadLine())

			Dim strFileName As String = ""
			' Every remaining line is one drawing path. The loop ends at end of file, when
			' ReadLine returns Nothing.
			Do
				strFileName = cStreamReader.ReadLine

				If strFileName Is Nothing = False Then
					Me.AddMessageToReport(CStr(Now) & "    Start elaboration of " & strFileName)

					Dim cICDoc As ICApiIronCAD.IZDoc = Nothing
					Try
						' A failed open is only logged; cICDoc stays Nothing and the file is
						' skipped.
						cICDoc = m_cICapp.OpenFile(strFileName, False)

					Catch ex As Exception
						Me.AddMessageToReport(CStr(Now) & "    Impossible to open " & strFileName)
					End Try


					If cICDoc Is Nothing = False Then
						' Implicit COM cast to a drawing. A document that is not a drawing fails
						' here, and the outer handler ends the whole list.
						Dim cICTDDoc As ICApiIronCAD.IZDrawingDoc = cICDoc
						Dim cISheets As Object

						cISheets = cICTDDoc.GetTDSheets()

						If bFitScale = True Then
							Dim lLoop As Integer

							' GetTDSheets returns a zero-based array, hence the bound of length -
							' 1.
							For lLoop = 0 To cISheets.length - 1
								Dim cICTDSheet As ICApiIronCAD.IZTDSheet = cISheets(lLoop)
								System.Windows.Forms.Application.DoEvents()

								If cICTDSheet Is Nothing = False Then
									Dim strSheetName As String

									strSheetName = cICTDSheet.Label
									Me.AddMessageToReport(CStr(Now) & "      Elaboration for Export PDF of :" & strFileName & "  Sheet :" & strSheetName)
									' Export sheets as PDFs
									Try
										Dim strSubDir As String = IO.Path.GetDirectoryName(strFileName)
										Dim strBaseFileName As String = IO.Path.GetFileNameWithoutExtension(strFileName)

										' EXPORT SHEET as PDF
										Dim cExportSheet As Object = CObj(cICTDSheet).ExportDrawingControl
										cExportSheet.CurveRepresentation = 1
										cExportSheet.DPI = 80
										' Output goes next to the drawing as <name>_<sheet
										' label>.pdf; for example, C:\d\Frame.icd with sheet S1
										' gives C:\d\Frame_S1.pdf. The numeric export type is
										' passed as written.
										cExportSheet.Export(strSubDir & "\" & strBaseFileName & "_" & cICTDSheet.Label & ".pdf", 19)
										' Fine export
									Catch ex As Exception
										Me.AddMessageToReport(CStr(Now) & "      ERROR Exporting PDF " & vbCrLf & ex.Message)
									End Try
								End If

								Me.AddMessageToReport(CStr(Now) & "      Completed Export PDF  of " & strFileName & " Sheet :" & cICTDSheet.Label)
								System.Windows.Forms.Application.DoEvents()
								setting.SilentMode = True
							Next lLoop
						End If

						Try
							Me.AddMessageToReport(CStr(Now) & "      Start Printing of :" & strFileName)
							' Printing goes through ActiveDoc, so it relies on the file just
							' opened being the active document.
							Dim cZPrinterControl As ICApiIronCAD.IZPrintControl = m_cICapp.ActiveDoc.PrintControl
							If cZPrinterControl Is Nothing = False Then
								Dim cPrinters As Object

								cPrinters = cZPrinterControl.GetAvailablePrinters()
								' The printer is looked up by the same index only to write its
								' name to the debug output. An index past the end of the list
								' throws, and the catch below logs the error and skips printing
								' for this file.
								Dim cZPrinter As ICApiIronCAD.IZPrinter = cPrinters(lPrinterIndex)
								Debug.Print(cZPrinter.Name)

								cZPrinterControl.Printer = lPrinterIndex
								cZPrinterControl.Copies = lCopies
								cZPrinterControl.PrintMethod = lPrintMode
								cZPrinterControl.ScaleToFitPage = bScaletofit
								cZPrinterControl.PrintQuality = lPrintQuality
								cZPrinterControl.PrintRangeString = ""
								cZPrinterControl.PrintRangeType = eZPrintRange.Z_PRINT_RANGE_ALL
								cZPrinterControl.UseZeroWidthLines = bZeroWidthPrint


								cZPrinterControl.PrintDocument()

							Else
								Me.AddMessageToReport(CStr(Now) & "      Impossible to get the PrinterControl ")
							End If
						Catch ex As Exception
							Me.AddMessageToReport(CStr(Now) & "      ERROR Getting PrinterControl " & vbCrLf & ex.Message)

						End Try
						setting.SilentMode = True
						cICDoc.SetModifiedFlag(False)
						cICDoc.Close2(True)

						Me.AddMessageToReport(CStr(Now) & "      Closing   of " & strFileName)
					End If
				End If

			Loop While strFileName Is Nothing = False

		Catch ex As Exception
			Me.AddMessageToReport(CStr(Now) & "    ERROR : " & ex.Message)

		End Try
	End Sub

	''' <summary>
	''' Print routine used for PRINT. It reads eight header lines, then opens each listed drawing
	''' through the late-bound ModelBooks collection, sets zero-width lines on every sheet, and
	''' prints each sheet separately through its own PrinterControl. Before each print it writes
	''' output settings for the PDF printer's COM settings object so the job lands in
	''' &lt;drawing&gt;_&lt;sheet&gt;.pdf without dialogs, then waits for the settings file to
	''' disappear. lID records the last step reached and goes into the report if an exception
	''' escapes.
	''' </summary>
	Private Sub ParsePrintCMDFile(cStreamReader As System.IO.StreamReader)
		Dim lID As Integer = 0
		Try
			Dim setting As ICAPI.IZBaseAppSetups
			Dim strFileNameToPrint As String

			Dim lPrinterIndex As Integer
			Dim lCopies As Integer
			Dim lPrintMode As Integer
			Dim bScaletofit As Boolean
			Dim lPrintQuality As Integer
			Dim bFitScale As Boolean
			Dim bZeroWidthPrint As Boolean

			setting = m_cICapp
			setting.SilentMode = True

			' The header order matches ParsePrintCMDFileICAPI. The drawings to print are the lines
			' that follow these eight.
			lPrinterIndex = Val(cStreamReader.ReadLine())
			strFileNameToPrint = cStreamReader.ReadLine()
			lPrintQuality = Val(cStreamReader.ReadLine())
			lPrintMode = Val(cStreamReader.ReadLine())
			lCopies = Val(cStreamReader.ReadLine())

			bScaletofit = CBool(cStreamReader.ReadLine())
			bFitScale = CBool(cStreamReader.ReadLine())
			bZeroWidthPrint = CBool(cStreamReader.ReadLine())


			' The running instance is the application that loaded this add-in. The later steps use
			' it late-bound for ModelBooks and Sheets.
			Dim iIronCadApp As Object = m_cICapp

			If iIronCadApp Is Nothing = False Then
				Dim strFileName As String = ""

				Do
					Dim FileOpen As Object = Nothing
					strFileName = cStreamReader.ReadLine

					If strFileName Is Nothing = False Then
						Me.AddMessageToReport(CStr(Now) & "    Start elaboration of " & strFileName)
						Try

							' ModelBooks.Add opens the file late-bound. Any failure leaves
							' FileOpen as Nothing, and only the "Impossible to open" line is
							' logged.
							FileOpen = iIronCadApp.ModelBooks.Add(strFileName, False)

						Catch ex As Exception

						End Try

						If FileOpen Is Nothing = True Then

							Me.AddMessageToReport(CStr(Now) & "    Impossible to open " & strFileName)

						Else
							Me.AddMessageToReport(CStr(Now) & "      File Opened :" & strFileName)

							' Both interfaces come from ActiveDoc, so they refer to the book just
							' added only if it became the active document. oIZDoc is the one
							' closed at the end.
							Dim oIZDoc As IZDoc = m_cICapp.ActiveDoc
							Dim iIZDrawingDocCC As IZDrawingDoc = m_cICapp.ActiveDoc
							lID = 1
							Try
								' Errors while setting zero-width lines are ignored, so printing
								' still goes ahead.
								Dim iArray = iIZDrawingDocCC.GetTDSheets
								For i = 0 To iArray.length - 1
									Dim iSheet As IZTDSheet = iArray(i)
									iSheet.ZeroWidthLines = bZeroWidthPrint

								Next

							Catch

							End Try

							lID = 2
							Me.AddMessageToReport(CStr(Now) & "    Start elaboration of  Sheets")
							' Sheets in this late-bound collection are numbered from 1, unlike the
							' zero-based GetTDSheets array above.
							For i As Integer = 1 To FileOpen.Sheets.Count
								lID = 3
								Dim iIZTdSheetB As Object = FileOpen.Sheets(i)
								System.Windows.Forms.Application.DoEvents()

								lID = 4
								If (iIZTdSheetB Is Nothing = False) Then
									Dim strSheetName As String
									strSheetName = FileOpen.Sheets(i).Name
									Me.AddMessageToReport(CStr(Now) & "      " & "Elaboration of :" & strFileName & "  Sheet :" & iIZTdSheetB.Name)


									lID = 5
									Dim cZPrinterControl As Object = iIZTdSheetB.PrinterControl

									lID = 6
									If cZPrinterControl Is Nothing = False Then
										Dim strPDFSettingsFileName As String = ""
										Dim strPDFNewFileName As String = ""
										Try
											' Settings are written per sheet: output path,
											' settings dialog never shown, PDF not opened
											' afterwards. Any failure here is swallowed and leaves
											' strPDFSettingsFileName empty; the wait loop below is
											' then skipped, and the sheet still prints.
											Dim oPDFPrinterSettings = CreateObject("Bullzip.PDFPrinterSettings", "")
											strPDFSettingsFileName = oPDFPrinterSettings.GetSettingsFileName(True)

											' For example, C:\d\Frame.icd with a sheet named S1
											' gives C:\d\Frame_S1.pdf. Replace removes every
											' occurrence of ".icd" in the path, not only the
											' extension.
											Dim strBaseFileName As String = Replace(strFileName, ".icd", "")
											strPDFNewFileName = strBaseFileName & "_" & FileOpen.Sheets(i).Name & ".pdf"
											oPDFPrinterSettings.setvalue("output", strPDFNewFileName)
											oPDFPrinterSettings.setvalue("showsettings", "never")
											oPDFPrinterSettings.setvalue("ShowPDF", "no")
											oPDFPrinterSettings.WriteSettings(True)
											oPDFPrinterSettings = Nothing
										Catch
										End Try

										lID = 7
										'Settings on Printer Control
										cZPrinterControl.Printer = lPrinterIndex + 1
										cZPrinterControl.Copies = lCopies
										cZPrinterControl.PrintMethod = lPrintMode
										cZPrinterControl.PrintMode = lPrintQuality
										cZPrinterControl.FittedPagePrint = bScaletofit

										cZPrinterControl.PrintDocument()
										'Fine Settings on PrinterControl

										lID = 8
										Dim iWatch As New Stopwatch
										Dim nCounter As Integer = 0
										' Waits while the settings file still exists; the log text
										' treats failure to remove it as the printer not having
										' taken the settings. Each pass spins about 200 ms between
										' DoEvents calls, and after the 51st pass (about 10
										' seconds) the loop logs and moves on. With no settings
										' file name, File.Exists of an empty string is False and
										' there is no wait.
										Do While System.IO.File.Exists(strPDFSettingsFileName) = True
											System.Windows.Forms.Application.DoEvents()
											iWatch.Restart()
											' Busy wait: the thread spins instead of sleeping, and
											' messages are pumped only before and after the spin.
											Do While iWatch.ElapsedMilliseconds <= 200
											Loop
											iWatch.Stop()
											System.Windows.Forms.Application.DoEvents()
											nCounter += 1
											If nCounter > 50 Then
												Me.AddMessageToReport(CStr(Now) & "    <<Bullzip.PDFPrinter>> PDFPrinter cannot delete the file " & strPDFSettingsFileName)
												Exit Do
											End If
										Loop
										lID = 9
									End If
								End If

								lID = 10
								' With the fit-scale header flag on, each sheet is also exported
								' directly to <drawing folder>\<base name>_<sheet>.pdf. Export
								' errors are ignored.
								If bFitScale = True Then

									lID = 11

									Try
										'***Export Sheet as PDF
										Dim strSubDir As String = IO.Path.GetDirectoryName(strFileName)
										Dim strBaseFileName As String = IO.Path.GetFileNameWithoutExtension(strFileName)

										Dim cExportSheet As Object = iIZTdSheetB.ExportDrawingControl
										cExportSheet.CurveRepresentation = 1
										cExportSheet.DPI = 80
										cExportSheet.Export(strSubDir & "\" & strBaseFileName & "_" & FileOpen.Sheets(i).Name & ".pdf", 19)
										lID = 12
									Catch

									End Try


									lID = 13

								End If
								Me.AddMessageToReport(CStr(Now) & "      " & "Completed   of " & strFileName & " Sheet :" & iIZTdSheetB.Name)
								System.Windows.Forms.Application.DoEvents()
								lID = 14
								' Silent mode is set again after each sheet, as in the ICAPI
								' variant.
								setting.SilentMode = True
								lID = 15
							Next
							lID = 16
							oIZDoc.SetModifiedFlag(False)
							lID = 17
							oIZDoc.Close2(True)
							lID = 18

							Me.AddMessageToReport(CStr(Now) & "      Closing   of " & strFileName)


						End If
					End If
					lID = 19
				Loop While strFileName Is Nothing = False

				lID = 20


			End If
		Catch ex As Exception
			' The logged ID shows which step failed; for example, "ERROR at ID: 7" means the
			' exception came while configuring the printer control or running PrintDocument. A
			' single escaped failure ends the whole list.
			Me.AddMessageToReport(CStr(Now) & "    ERROR at ID: " & lID & vbCrLf & ex.Message)

		End Try
	End Sub

	''' <summary>
	''' UPDATE_SOURCE has no header; each line is "drawing;old scene;new scene". For each drawing,
	''' the first linked scene is replaced with the third field, all views are updated, and the file
	''' is saved. A line with fewer than three fields throws into the outer catch, which is empty,
	''' so the run ends with no report line.
	''' </summary>
	Private Sub ParseUpdateSourceCMDFile(cStreamReader As System.IO.StreamReader)
		Try
			Dim setting As ICAPI.IZBaseAppSetups
			setting = m_cICapp

			setting.SilentMode = True

			' The main window stays hidden for the rest of the run.
			m_cICapp.Frame.Visible = False

			Dim iIronCadApp As Object = m_cICapp

			If iIronCadApp Is Nothing = False Then
				Dim vBeh() As Char = {";"c}
				Dim strLine2 As String

				Do
					Dim cICDoc As IZDoc = Nothing
					strLine2 = cStreamReader.ReadLine
					If strLine2 Is Nothing = False Then
						' Split keeps empty fields, so "a;;c" yields three entries. Each field is
						' trimmed before use.
						Dim aStr As String() = strLine2.Split(vBeh, StringSplitOptions.None)

						Dim strFileNameToElaborate As String = aStr(0).Trim
						Dim strOldFileName As String = aStr(1).Trim
						Dim strNewFileName As String = aStr(2).Trim
						If strFileNameToElaborate Is Nothing = False Then

							Me.AddMessageToReport(CStr(Now) & "    Start elaboration of " & strFileNameToElaborate)

							Try
								cICDoc = m_cICapp.OpenFile(strFileNameToElaborate, False)

							Catch ex As Exception

							End Try

							If cICDoc Is Nothing = True Then

								Me.AddMessageToReport(CStr(Now) & "    Impossible to open :" & strFileNameToElaborate)
								' This extra line tells a missing file apart from one that IronCAD
								' could not open.
								If System.IO.File.Exists(strFileNameToElaborate) = False Then
									Me.AddMessageToReport(CStr(Now) & "    File not found :" & strFileNameToElaborate)
								End If
							Else
								Try
									Dim cICTDDoc As IZDrawingDoc = cICDoc
									If cICTDDoc.GetLinkedScenesCount() > 0 Then
										Dim iArray As Object

										Dim iIZTDLinkedScene As ICApiIronCAD.IZTDLinkedScene
										Dim strScenaName As String


										iArray = cICTDDoc.GetLinkedScenes
										iIZTDLinkedScene = iArray(0)
										strScenaName = iIZTDLinkedScene.FullPathName

										Try
											' Save comes after UpdateAll, so the views are
											' refreshed against the new source before the file is
											' written. Save goes through ActiveDoc, so it relies
											' on the opened drawing being active.
											iIZTDLinkedScene.ChangeSource(strNewFileName, True)

											cICTDDoc.UpdateAll()
											m_cICapp.ActiveDoc.Save()

											Me.AddMessageToReport(CStr(Now) & "   Scene " & strScenaName & " Replaced with " & strNewFileName)


										Catch ex As Exception
											Me.AddMessageToReport(CStr(Now) & "   <<Error Replacing " & strScenaName & " with " & strNewFileName & " >>")

										End Try

									Else
										Me.AddMessageToReport(CStr(Now) & "   No Linked Scene found in " & strFileNameToElaborate)
									End If
								Catch ex As Exception
									Me.AddMessageToReport(CStr(Now) & "    <<Error in Elaboration " & strFileNameToElaborate & " >>" & vbCrLf & ex.Message & "<<End Error Description >>")
								End Try
								' The close runs after success and failure alike, so each drawing
								' is released before the next line is read.
								cICDoc.SetModifiedFlag(False)
								cICDoc.Close2(True)


							End If
						End If


					End If
				Loop While strLine2 Is Nothing = False

			End If
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' EXPORT2D reads a count N, then N blocks of 23 setting lines (one block per export type),
	''' then treats each further line as a drawing path. Each sheet selected by a setting is
	''' exported with that setting's curve, colour, scale and DPI options. When a setting joins
	''' sheets, its per-sheet files are gathered in a temp folder and, after the drawing closes,
	''' merged by joinSheetFiles into &lt;drawing&gt;(&lt;type&gt;).&lt;ext&gt;. A sheet's errors
	''' are logged and the next sheet goes on; an error outside those handlers ends the run.
	''' </summary>
	Private Sub ParseExport2DCMDFile(cStreamReader As System.IO.StreamReader)
		Try
			''********************************************************************************************
			''''GENERAL SETTINGS AND COPMMANDS
			''********************************************************************************************
			Dim setting As ICAPI.IZBaseAppSetups
			setting = m_cICapp
			m_cICapp.Frame.Visible = False
			setting.SilentMode = True

			''********************************************************************************************
			''''END GENERAL SETTINGS AND COPMMANDS
			''********************************************************************************************




			''********************************************************************************************
			''''READS TYPES FORMAT TO EXPORT
			''********************************************************************************************
			Dim iLoop As Integer
			Dim iTypesCount As Integer
			' A blank or non-numeric count gives 0, so no settings are read and the next line is
			' taken as the first drawing.
			iTypesCount = Val(cStreamReader.ReadLine())
			Dim aryExportSettings As New System.Collections.ArrayList
			For iLoop = 0 To iTypesCount - 1
				Dim oNewSetting As New ExportSetting
				' TypeName goes through Val, so it is always a number in text form: "3" stays "3"
				' and "DXF" becomes "0". It appears in output names as (<TypeName>).
				oNewSetting.TypeName = CStr(Val(cStreamReader.ReadLine()))
				oNewSetting.Enabled = CBool(cStreamReader.ReadLine())
				oNewSetting.Type = Val(cStreamReader.ReadLine())
				oNewSetting.CurveType = Val(cStreamReader.ReadLine())
				oNewSetting.DPI = Val(cStreamReader.ReadLine())
				oNewSetting.ExportAllSheets = CBool(cStreamReader.ReadLine())
				oNewSetting.ExportColors = CBool(cStreamReader.ReadLine())
				oNewSetting.ExportInLayers = CBool(cStreamReader.ReadLine())
				oNewSetting.ExportInTheSameFolder = CBool(cStreamReader.ReadLine())
				oNewSetting.ExportOnlyJoinedFile = CBool(cStreamReader.ReadLine())
				oNewSetting.FileExtension = cStreamReader.ReadLine()
				oNewSetting.FolderName = cStreamReader.ReadLine()
				oNewSetting.IgnoreScale = CBool(cStreamReader.ReadLine())
				oNewSetting.JoinMode = Val(cStreamReader.ReadLine())
				oNewSetting.JoinRowCol = Val(cStreamReader.ReadLine())
				oNewSetting.JoinSheets = CBool(cStreamReader.ReadLine())
				oNewSetting.Scale = Val(cStreamReader.ReadLine())
				oNewSetting.ScaleBasedOnViewScale = CBool(cStreamReader.ReadLine())
				' SheetsToExport holds 1-based sheet numbers and ranges, such as "1,3-5"; see the
				' selection logic below.
				oNewSetting.SheetsToExport = cStreamReader.ReadLine()
				' The value read here is replaced whenever the setting joins sheets.
				oNewSetting.TEMPFolder = cStreamReader.ReadLine()
				oNewSetting.UseICPrefix = CBool(cStreamReader.ReadLine())
				oNewSetting.ScaleBasedOnViewName = CBool(cStreamReader.ReadLine())
				oNewSetting.ViewScaleName = cStreamReader.ReadLine()
				aryExportSettings.Add(oNewSetting)
			Next
			''********************************************************************************************
			''''END READS TYPES FORMAT TO EXPORT
			''********************************************************************************************


			''********************************************************************************************
			''''READS GENERAL FILES
			''********************************************************************************************
			Dim strFile As String = ""
			Do
				strFile = cStreamReader.ReadLine
				If strFile Is Nothing = False Then
					''********************************************************************************************
					''''FILE OPENING
					''********************************************************************************************
					Me.AddMessageToReport(CStr(Now) & "    Start elaboration of " & strFile)
					Dim ofileOpen As ICApiIronCAD.IZDoc = Nothing
					Dim iCICTDDoc As IZDrawingDoc = Nothing
					Try
						ofileOpen = m_cICapp.OpenFile(strFile, True)
						iCICTDDoc = ofileOpen
					Catch ex As Exception
						Me.AddMessageToReport(CStr(Now) & "    Error: " & ex.Message & " opening :" & strFile)
					End Try
					''********************************************************************************************
					''''END FILE OPENING
					''********************************************************************************************
					''''CLEAR THE TEMP FOLDER
					''********************************************************************************************
					If System.IO.Directory.Exists(System.IO.Path.GetTempPath & "IPROExport2D") = True Then System.IO.Directory.Delete(System.IO.Path.GetTempPath & "IPROExport2D", True)
					''********************************************************************************************
					''''END CLEAR THE TEMP FOLDER
					''********************************************************************************************
					''''START EXPORT SHEETS
					''********************************************************************************************
					If iCICTDDoc Is Nothing = False Then
						''********************************************************************************************
						''''LOOP ON SHEETS
						''********************************************************************************************
						Dim iArray As ICApiIronCAD.IZArray
						' The whole %TEMP%\IPROExport2D tree is deleted just before this block, so
						' each drawing's join folders start empty and hold only that drawing's
						' sheets.
						iArray = iCICTDDoc.GetTDSheetsZArray()

						Dim iCICTDDocSheet As ICApiIronCAD.IZTDSheet = Nothing
						Dim strSubDir As String = ""
						Dim strBaseFileName As String = ""
						' iI is the 1-based sheet number. It fetches the sheet (as iI - 1 into the
						' zero-based array) and is matched against SheetsToExport.
						Dim iCount As Integer = iCICTDDoc.GetTDSheetsCount()

						For iI = 1 To iCount
							''********************************************************************************************
							'''GETS THE SHEET
							''********************************************************************************************
							iArray.Get(iI - 1, iCICTDDocSheet)
							Dim strScaleName As String = ""
							' With several sheets, the label becomes part of the file name as
							' _<label>_. A single-sheet drawing gets no sheet part.
							If iCICTDDoc.GetTDSheetsCount > 1 Then
								strScaleName = "_" & iCICTDDocSheet.Label & "_"
							Else
								strScaleName = ""
							End If

							If iCICTDDocSheet Is Nothing = False Then
								Dim strSpecFile As String = ""
								Dim strTypeExtension As String = ""
								Try
									Dim iExportSettings As ICAPI.IZTDExportControl = iCICTDDocSheet.TDExportControl

									''********************************************************************************************
									''''END GETS THE SHEET
									''********************************************************************************************
									''********************************************************************************************
									''''LOOP ON EXPORT TYPES TO ELABORATE
									''********************************************************************************************
									Dim i As Integer
									Dim oExportSetting As ExportSetting
									For i = 0 To aryExportSettings.Count - 1
										oExportSetting = aryExportSettings.Item(i)
										If oExportSetting.Enabled = True Then
											' For example, TypeName 3 with extension DXF gives
											' "(3).DXF".
											strTypeExtension = "(" & oExportSetting.TypeName & ")." & oExportSetting.FileExtension
											''********************************************************************************************
											'''SELECTS THE CURVE TYPE
											''********************************************************************************************
											Dim iCurveType As Integer
											' Command-file curve codes map as follows: 1 becomes
											' 0, 2 becomes 1, and -1 takes the sheet's own default
											' curve type.
											If oExportSetting.CurveType = 1 Then
												iCurveType = 0
											ElseIf oExportSetting.CurveType = 2 Then
												iCurveType = 1
											ElseIf oExportSetting.CurveType = -1 Then
												iCurveType = iCICTDDocSheet.DefaultCurveType
											End If
											''********************************************************************************************
											'''END SELECTS THE CURVE TYPE
											''********************************************************************************************
											'''GETS THE FOLDER NAME
											''********************************************************************************************
											Dim strFolderName As String = ""
											' A separate output folder is created on demand.
											' Otherwise the empty string later selects the
											' drawing's own folder.
											If oExportSetting.ExportInTheSameFolder = False Then
												strFolderName = oExportSetting.FolderName
												If System.IO.Directory.Exists(strFolderName) = False Then
													System.IO.Directory.CreateDirectory(strFolderName)
												End If
											Else
												strFolderName = ""
											End If
											''********************************************************************************************
											'''FOLDER FOR JOINED SHEETS
											''********************************************************************************************
											If oExportSetting.JoinSheets = True Then
												Dim strFolder As String
												Dim strExt As String
												strFolder = System.IO.Path.GetTempPath
												strExt = oExportSetting.FileExtension & oExportSetting.TypeName
												' Each joining setting gets the folder
												' %TEMP%\IPROExport2D\<ext><TypeName>, for example
												' ...\IPROExport2D\DXF3. Two settings with the same
												' extension therefore use separate folders whenever
												' their type numbers differ.
												oExportSetting.TEMPFolder = strFolder & "IPROExport2D\" & strExt
												If System.IO.Directory.Exists(oExportSetting.TEMPFolder) = False Then
													System.IO.Directory.CreateDirectory(oExportSetting.TEMPFolder)
												End If
											End If
											''********************************************************************************************
											'''END FOLDER FOR JOINED SHEETS
											''********************************************************************************************
											''********************************************************************************************
											'''CHECKS I HAVE TO EXPORT THIS SHEET
											''********************************************************************************************
											Dim bExportDrawing As Boolean = False
											If oExportSetting.ExportAllSheets = True Then
												bExportDrawing = True
											Else
												' Each comma item is either one sheet number or a
												' range with "-". Val reads the leading number, so
												' "3-5" gives start 3, and Mid after the dash gives
												' end 5; sheet 4 matches and sheet 6 does not. The
												' first matching item ends the search.
												Dim sArray() As String = oExportSetting.SheetsToExport.Split(","c)
												For iIndex As Integer = 0 To sArray.Length - 1
													Dim iPos As Integer
													Dim iStartS As Integer
													Dim iEndS As Integer

													iPos = InStr(1, sArray(iIndex), "-")
													If iPos > 0 Then
														iStartS = Val(sArray(iIndex))
														iEndS = Val(Mid(sArray(iIndex), iPos + 1))
														If iI >= iStartS And iI <= iEndS Then
															bExportDrawing = True
															Exit For
														End If
													Else
														If Val(sArray(iIndex)) = iI Then
															bExportDrawing = True
															Exit For
														End If
													End If
												Next
											End If
											''********************************************************************************************
											'''END CHECKS I HAVE TO EXPORT THIS SHEET
											''********************************************************************************************
											If bExportDrawing = True Then
												''********************************************************************************************
												''SETS THE WIDELINE
												iExportSettings.CurveRepresentation = iCurveType
												iExportSettings.ExportColors = oExportSetting.ExportColors
												iExportSettings.IgnoreViewScale = oExportSetting.IgnoreScale
												iExportSettings.ICPrefix = oExportSetting.UseICPrefix
												iExportSettings.DPI = oExportSetting.DPI

												''''SETS THE SCALE FOR EXPORTING
												If Val(m_cICapp.ApiVersion) >= 15 Then
													Try
														If oExportSetting.ScaleBasedOnViewScale = True Then
															If oExportSetting.ScaleBasedOnViewName = False Then
																If oExportSetting.Scale <> 0 Then iExportSettings.SetDwgDxfBasedOnViewScale(True, oExportSetting.Scale)
															Else
																Dim dScale As Double = getScaleValueForView(iCICTDDocSheet, oExportSetting.ViewScaleName)
																If dScale <> 0 Then iExportSettings.SetDwgDxfBasedOnViewScale(True, dScale)
															End If
														End If
													Catch ex As Exception

													End Try
												End If
												''********************************************************************************************

												If strFolderName = "" Then
													strSubDir = System.IO.Path.GetDirectoryName(strFile)
												Else
													strSubDir = strFolderName
												End If
												strBaseFileName = IO.Path.GetFileNameWithoutExtension(strFile)

												Dim iNumFileToElaborate As Integer = 0
												strSpecFile = ""

												' Finds a free name by adding _1, _2 and so on
												' before the type part; for example
												' Frame_S1_(3).DXF, then Frame_S1__1(3).DXF.
												Do
													If System.IO.File.Exists(strSubDir & "\" & strBaseFileName & strScaleName & strSpecFile & strTypeExtension) = True Then
														iNumFileToElaborate = iNumFileToElaborate + 1
														strSpecFile = "_" & iNumFileToElaborate
													Else
														Exit Do
													End If
												Loop While True

												' The setting's Type number is passed as the export
												' format.
												iExportSettings.ExportSheet(iCICTDDocSheet, strSubDir & "\" & strBaseFileName & strScaleName & strSpecFile & strTypeExtension, oExportSetting.Type)

												' For joining, the exported sheet is copied into the
												' join folder. It is moved instead when only the
												' joined file is wanted, so no per-sheet file stays
												' in the output folder.
												If oExportSetting.JoinSheets = True Then
													Debug.Print("SOURCE   :" & strSubDir & "\" & strBaseFileName & strScaleName & strSpecFile & strTypeExtension)
													Debug.Print("DEST     :" & oExportSetting.TEMPFolder & "\" & strBaseFileName & strScaleName & strSpecFile & strTypeExtension)

													If oExportSetting.ExportOnlyJoinedFile = False Then
														System.IO.File.Copy(strSubDir & "\" & strBaseFileName & strScaleName & strSpecFile & strTypeExtension, oExportSetting.TEMPFolder & "\" & strBaseFileName & strScaleName & strSpecFile & strTypeExtension)
													Else
														System.IO.File.Move(strSubDir & "\" & strBaseFileName & strScaleName & strSpecFile & strTypeExtension, oExportSetting.TEMPFolder & "\" & strBaseFileName & strScaleName & strSpecFile & strTypeExtension)

													End If
												End If

												Me.AddMessageToReport(CStr(Now) & "    End elaboration of " & strFile & " Sheet: " & iCICTDDocSheet.Label & " Type: " & oExportSetting.TypeName)
											End If
										End If
									Next

									''********************************************************************************************
									''''END LOOP ON EXPORT TYPES TO ELABORATE
									''********************************************************************************************
								Catch ex As Exception
									Me.AddMessageToReport(CStr(Now) & "    <Error>: " & ex.Message)
								End Try
							End If
						Next
						''********************************************************************************************
						''''END LOOP ON SHEETS
						''********************************************************************************************
						ofileOpen.SetModifiedFlag(False)
						' The drawing is closed before joining; the merge works only on files
						' already on disk.
						ofileOpen.Close2(True)

						''********************************************************************************************
						''''JOINS THE FILES CREATED
						''********************************************************************************************
						For i = 0 To aryExportSettings.Count - 1
							Dim oExportSetting As ExportSetting = CType(aryExportSettings.Item(i), ExportSetting)
							If oExportSetting.Enabled = True Then
								If oExportSetting.JoinSheets = True Then
									Dim dirInfo As System.IO.DirectoryInfo
									Dim fileInfo() As System.IO.FileInfo
									Dim strJoinedFile As String
									dirInfo = New System.IO.DirectoryInfo(oExportSetting.TEMPFolder)
									fileInfo = dirInfo.GetFiles("*.*")
									Dim strOutDir As String
									' Joined output goes to the setting's folder only when a
									' separate, non-empty folder is configured; otherwise it goes
									' next to the drawing.
									If oExportSetting.ExportInTheSameFolder = False AndAlso (oExportSetting.FolderName = "") = False Then
										strOutDir = oExportSetting.FolderName
									Else
										strOutDir = System.IO.Path.GetDirectoryName(strFile)
									End If
									Dim bJoined As Boolean = False
									' Joining runs only when the temp folder holds more than one
									' file. With a single sheet, or when no joined file is made,
									' moved sheet files go back to the output folder before the
									' folder is deleted.
									If fileInfo.Length > 1 Then
										Try
											strJoinedFile = joinSheetFiles(oExportSetting.FileExtension, oExportSetting.TEMPFolder, strBaseFileName, oExportSetting.JoinMode, oExportSetting.JoinRowCol)
											If (strJoinedFile = "") = False Then
												' The merged path comes back without an extension.
												' It is copied, overwriting any existing file, to
												' <out>\<drawing>(<type>).<ext>. strBaseFileName
												' still holds this drawing's name from the sheet
												' loop.
												System.IO.File.Copy(strJoinedFile & "." & oExportSetting.FileExtension, strOutDir & "\" & strBaseFileName & "(" & oExportSetting.TypeName & ")." & oExportSetting.FileExtension, True)
												bJoined = True
											End If
										Catch ex As Exception
											' A join failure appears in a modal message box, not
											' in the report.
											MessageBox.Show(ex.Message)
										End Try
									End If
									' When no joined file was made, sheet files that were moved
									' away are moved back to the output folder.
									If bJoined = False AndAlso oExportSetting.ExportOnlyJoinedFile = True Then
										For Each oSheetFile As System.IO.FileInfo In fileInfo
											oSheetFile.MoveTo(strOutDir & "\" & oSheetFile.Name)
										Next
									End If
									' Deleting the join folder also removes the per-sheet copies
									' and the merged intermediate file.
									dirInfo.Delete(True)
								End If
							End If
						Next
						''********************************************************************************************
						''''END EXPORT SHEETS
						''********************************************************************************************
					End If
				End If

			Loop While strFile Is Nothing = False
			''********************************************************************************************
			''''END READS GENERAL FILES
			''********************************************************************************************
		Catch ex As Exception
			Me.AddMessageToReport(CStr(Now) & "    <<Error in ParseExport2DCMDFile>>: " & ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Merges every file in strTEMPFolder into one DXF or DWG model. Each source file becomes a
	''' block named after the file and is inserted on a grid, left to right with 100 units between
	''' files. After iMaxRow inserts, the next row starts 100 units beyond the tallest file of the
	''' finished row. The result is written into the same folder as &lt;base&gt;.dxf or
	''' &lt;base&gt;.dwg, and the path without extension is returned; an empty string means nothing
	''' was merged.
	''' </summary>
	Private Function joinSheetFiles(strFileExtension As String, strTEMPFolder As String, strBaseFileName As String, iMode As Integer, iRowCol As Integer) As String
		Dim lJoinModels As Integer
		Dim lColumnAdded As Integer
		Dim dNewXPosition As Double
		Dim dNewYPosition As Double

		Dim strResult As String = ""
		lJoinModels = 0
		lColumnAdded = 0
		dNewXPosition = 0
		dNewYPosition = 0

		Dim dirInfo As System.IO.DirectoryInfo
		Dim fileInfo() As System.IO.FileInfo
		Dim dDistanceDisplace As Double = 0

		dirInfo = New System.IO.DirectoryInfo(strTEMPFolder)
		fileInfo = dirInfo.GetFiles()

		Dim strFullFileName As String = ""
		Dim iMaxRow As Integer = 0

		' Mode 0 turns iRowCol into a per-row count by dividing the file count and rounding to
		' even: 6 files and 2 give 3 per row, and 5 files and 2 give 2.5, rounded to 2. Other
		' modes use iRowCol directly. A per-row count of 0 puts each file on a new row. A zero
		' iRowCol in mode 0 overflows the Integer conversion before any file is read.
		If iMode = 0 Then
			iMaxRow = System.Math.Round(fileInfo.Length / iRowCol)
		Else
			iMaxRow = iRowCol
		End If


		If strFileExtension.Trim = "DXF" Then
			Try

				Dim iDXFModel As WW.Cad.Model.DxfModel = Nothing
				Dim iDxfModelFinale As New WW.Cad.Model.DxfModel
				Dim iPointDisp As New WW.Math.Point3D(0, 0, 0)

				For i As Integer = 0 To fileInfo.Length - 1
					strFullFileName = fileInfo(i).FullName

					Try
						' An unreadable file ends the merge with a message box and an empty
						' result, so the caller keeps the per-sheet files.
						iDXFModel = WW.Cad.IO.DxfReader.Read(strFullFileName)
					Catch ex As Exception
						MessageBox.Show(ex.Message)
						Return strResult
					End Try


					Dim cBoundCalc As New WW.Cad.Drawing.BoundsCalculator
					cBoundCalc.GetBounds(iDXFModel)
					' dDistanceDisplace holds the tallest height seen in the current row and sets
					' the step to the next row.
					If cBoundCalc.Bounds.Delta.Y > dDistanceDisplace Then
						dDistanceDisplace = cBoundCalc.Bounds.Delta.Y
					End If

					' A fresh clone context per source file targets the merged model, so cloned
					' entities are resolved into iDxfModelFinale.
					Dim iCloneContext As New WW.Cad.Model.CloneContext(iDxfModelFinale, WW.Cad.Model.ReferenceResolutionType.CloneMissing)
					Dim blkDxfBlock As New WW.Cad.Model.Tables.DxfBlock(fileInfo(i).Name)

					iDxfModelFinale.Blocks.Add(blkDxfBlock)
					' The lookup ignores case and is created anew for each source file, so reuse
					' of a renamed block happens only within one sheet file.
					Dim dictNamedBlocks As New System.Collections.Generic.Dictionary(Of String, WW.Cad.Model.Tables.DxfBlock)(System.StringComparer.OrdinalIgnoreCase)
					'---- SCORRE TUTTA LA Scena Esterna fino alle insert
					For Each de As WW.Cad.Model.Entities.DxfEntity In iDXFModel.Entities
						Debug.Print(de.EntityType)
						' Top-level INSERTs are rebuilt so their blocks can be renamed. Every
						' other entity is cloned straight into the file's block.
						If de.EntityType = "INSERT" Then
							Dim diInsert As WW.Cad.Model.Entities.DxfInsert = de
							If diInsert.Block.Name.StartsWith("*") = False Then
								' Each named block gets the source file name and "$0$0" as a
								' prefix. This keeps blocks with the same name from different
								' sheet files apart in the merged model, and the cloned INSERT is
								' repointed to the renamed block. A block inserted more than once is
								' copied only once.
								Dim blkDxfBlockInterno As WW.Cad.Model.Tables.DxfBlock = Nothing
								If dictNamedBlocks.TryGetValue(diInsert.Block.Name, blkDxfBlockInterno) = False Then
									blkDxfBlockInterno = New WW.Cad.Model.Tables.DxfBlock(fileInfo(i).Name & "$0$0" & diInsert.Block.Name)

									iDxfModelFinale.Blocks.Add(blkDxfBlockInterno)
									dictNamedBlocks.Add(diInsert.Block.Name, blkDxfBlockInterno)

									For Each deBlock As WW.Cad.Model.Entities.DxfEntity In diInsert.Block.Entities
										Dim deCloneBlock As WW.Cad.Model.Entities.DxfEntity = deBlock.Clone(iCloneContext)
										blkDxfBlockInterno.Entities.Add(deCloneBlock)
									Next
								End If
								Dim deCloneExt As WW.Cad.Model.Entities.DxfEntity = de.Clone(iCloneContext)
								Dim diCloneExt As WW.Cad.Model.Entities.DxfInsert = deCloneExt
								diCloneExt.Block = blkDxfBlockInterno
								blkDxfBlock.Entities.Add(deCloneExt)
							Else
								' Anonymous blocks, whose names start with "*", are copied again
								' for every INSERT that uses them. The copy keeps a leading "*"
								' and the IsAnonymous flag.
								Dim blkDxfBlockInternoAnon As New WW.Cad.Model.Tables.DxfBlock("*" & fileInfo(i).Name & "$0$0" & diInsert.Block.Name)
								blkDxfBlockInternoAnon.IsAnonymous = True

								iDxfModelFinale.Blocks.Add(blkDxfBlockInternoAnon)

								For Each deBlock As WW.Cad.Model.Entities.DxfEntity In diInsert.Block.Entities
									Dim deCloneBlock As WW.Cad.Model.Entities.DxfEntity = deBlock.Clone(iCloneContext)
									blkDxfBlockInternoAnon.Entities.Add(deCloneBlock)


									' A dimension inside an anonymous block gets its own renamed
									' anonymous block. Its text height comes from the MTEXT in the
									' original dimension block (the last one wins if there are
									' several), and GenerateBlock then rebuilds the dimension
									' geometry into the new block.
									If deCloneBlock.EntityType = "DIMENSION" Then
										Dim dimClone As WW.Cad.Model.Entities.DxfDimension = deCloneBlock
										Dim blkDimensionNewBlockName As New WW.Cad.Model.Tables.DxfBlock("*" & fileInfo(i).Name & "$0$0" & dimClone.Block.Name)
										blkDimensionNewBlockName.IsAnonymous = True
										iDxfModelFinale.Blocks.Add(blkDimensionNewBlockName)
										dimClone.Block = blkDimensionNewBlockName

										Dim dimOriginal As WW.Cad.Model.Entities.DxfDimension = deBlock
										For Each mText As WW.Cad.Model.Entities.DxfEntity In dimOriginal.Block.Entities
											If mText.EntityType = "MTEXT" Then
												Dim dimMText As WW.Cad.Model.Entities.DxfMText = mText
												dimClone.DimensionStyleOverrides.TextHeight = dimMText.Height
											End If
										Next

										dimClone.GenerateBlock()
									End If


								Next
								Dim deCloneExt As WW.Cad.Model.Entities.DxfEntity = de.Clone(iCloneContext)
								Dim diCloneExt As WW.Cad.Model.Entities.DxfInsert = deCloneExt
								diCloneExt.Block = blkDxfBlockInternoAnon
								blkDxfBlock.Entities.Add(deCloneExt)
							End If


						Else
							Dim deClone As WW.Cad.Model.Entities.DxfEntity = de.Clone(iCloneContext)
							blkDxfBlock.Entities.Add(deClone)
						End If

					Next
					iDxfModelFinale.Entities.Add(New WW.Cad.Model.Entities.DxfInsert(blkDxfBlock, iPointDisp))

					' Grid example: files 400 wide by 200 high and 300 wide by 250 high, two per
					' row, sit at X 0 and X 500. The next row starts at X 0, Y 350.
					iPointDisp.X = iPointDisp.X + (cBoundCalc.Bounds.Delta.X + 100)

					lColumnAdded = lColumnAdded + 1
					If lColumnAdded >= iMaxRow Then
						iPointDisp.X = 0
						iPointDisp.Y = iPointDisp.Y + (dDistanceDisplace + 100)
						dDistanceDisplace = 0
						lColumnAdded = 0
						lJoinModels = lJoinModels + 1
					End If

				Next i
				' The merged DXF is written into the join folder itself. The caller built its file
				' list before this call and deletes the folder afterwards.
				WW.Cad.IO.DxfWriter.Write(strTEMPFolder & "\" & strBaseFileName & ".dxf", iDxfModelFinale, False)
				strResult = strTEMPFolder & "\" & strBaseFileName

			Catch ex As Exception
				Dim strMessage As String = "Error elaborating DXF format of :" & strFullFileName & vbCrLf & ex.Message
				Me.AddMessageToReport(CStr(Now) & "    " & strMessage)
				strResult = ""
			End Try
		ElseIf strFileExtension = "DWG" Then
			Try
				Dim iDwgModel As WW.Cad.Model.DxfModel = Nothing
				Dim iDxfModelFinale As New WW.Cad.Model.DxfModel
				Dim iPointDisp As New WW.Math.Point3D(0, 0, 0)


				For i As Integer = 0 To fileInfo.Length - 1
					strFullFileName = fileInfo(i).FullName
					iDwgModel = WW.Cad.IO.DwgReader.Read(strFullFileName)

					Dim cBoundCalc As New WW.Cad.Drawing.BoundsCalculator
					cBoundCalc.GetBounds(iDwgModel)
					If cBoundCalc.Bounds.Delta.Y > dDistanceDisplace Then
						dDistanceDisplace = cBoundCalc.Bounds.Delta.Y
					End If

					Dim iCloneContext As New WW.Cad.Model.CloneContext(iDxfModelFinale, WW.Cad.Model.ReferenceResolutionType.CloneMissing)
					Dim blkDxfBlock As New WW.Cad.Model.Tables.DxfBlock(fileInfo(i).Name)
					iDxfModelFinale.Blocks.Add(blkDxfBlock)


					'---- SCORRE TUTTA LA Scena Esterna
					For Each de As WW.Cad.Model.Entities.DxfEntity In iDwgModel.Entities
						Debug.Print(de.EntityType)
						If de.EntityType = "INSERT" Then
							Dim diInsert As WW.Cad.Model.Entities.DxfInsert = de
							If diInsert.Block.Name.StartsWith("*") = False Then
								Dim blkDxfBlockInterno As New WW.Cad.Model.Tables.DxfBlock(fileInfo(i).Name & "$0$0" & diInsert.Block.Name)

								iDxfModelFinale.Blocks.Add(blkDxfBlockInterno)

								For Each deBlock As WW.Cad.Model.Entities.DxfEntity In diInsert.Block.Entities
									Dim deCloneBlock As WW.Cad.Model.Entities.DxfEntity = deBlock.Clone(iCloneContext)
									blkDxfBlockInterno.Entities.Add(deCloneBlock)
								Next
								Dim deCloneExt As WW.Cad.Model.Entities.DxfEntity = de.Clone(iCloneContext)
								Dim diCloneExt As WW.Cad.Model.Entities.DxfInsert = deCloneExt
								diCloneExt.Block = blkDxfBlockInterno
								blkDxfBlock.Entities.Add(deCloneExt)
							Else
								Dim blkDxfBlockInternoAnon As New WW.Cad.Model.Tables.DxfBlock("*" & fileInfo(i).Name & "$0$0" & diInsert.Block.Name)
								blkDxfBlockInternoAnon.IsAnonymous = True

								iDxfModelFinale.Blocks.Add(blkDxfBlockInternoAnon)

								For Each deBlock As WW.Cad.Model.Entities.DxfEntity In diInsert.Block.Entities
									Dim deCloneBlock As WW.Cad.Model.Entities.DxfEntity = deBlock.Clone(iCloneContext)
									blkDxfBlockInternoAnon.Entities.Add(deCloneBlock)


									If deCloneBlock.EntityType = "DIMENSION" Then
										Dim dimClone As WW.Cad.Model.Entities.DxfDimension = deCloneBlock
										Dim blkDimensionNewBlockName As New WW.Cad.Model.Tables.DxfBlock("*" & fileInfo(i).Name & "$0$0" & dimClone.Block.Name)
										blkDimensionNewBlockName.IsAnonymous = True
										iDxfModelFinale.Blocks.Add(blkDimensionNewBlockName)
										dimClone.Block = blkDimensionNewBlockName

										Dim dimOriginal As WW.Cad.Model.Entities.DxfDimension = deBlock
										For Each mText As WW.Cad.Model.Entities.DxfEntity In dimOriginal.Block.Entities
											If mText.EntityType = "MTEXT" Then
												Dim dimMText As WW.Cad.Model.Entities.DxfMText = mText
												dimClone.DimensionStyleOverrides.TextHeight = dimMText.Height
											End If
										Next

										dimClone.GenerateBlock()
									End If

								Next
								Dim deCloneExt As WW.Cad.Model.Entities.DxfEntity = de.Clone(iCloneContext)
								Dim diCloneExt As WW.Cad.Model.Entities.DxfInsert = deCloneExt
								diCloneExt.Block = blkDxfBlockInternoAnon
								blkDxfBlock.Entities.Add(deCloneExt)
							End If
						Else
							Dim deClone As WW.Cad.Model.Entities.DxfEntity = de.Clone(iCloneContext)
							blkDxfBlock.Entities.Add(deClone)

						End If

					Next

					iDxfModelFinale.Entities.Add(New WW.Cad.Model.Entities.DxfInsert(blkDxfBlock, iPointDisp))
					iPointDisp.X = iPointDisp.X + (cBoundCalc.Bounds.Delta.X + 100)

					lColumnAdded = lColumnAdded + 1
					If lColumnAdded >= iMaxRow Then
						iPointDisp.X = 0
						iPointDisp.Y = iPointDisp.Y + (dDistanceDisplace + 100)
						dDistanceDisplace = 0
						lColumnAdded = 0
						lJoinModels = lJoinModels + 1

					End If

				Next i
				' The merged model is written as DWG to <TEMPFolder>\<base>.dwg.
				WW.Cad.IO.DwgWriter.Write(strTEMPFolder & "\" & strBaseFileName & ".dwg", iDxfModelFinale)
				strResult = strTEMPFolder & "\" & strBaseFileName

			Catch ex As Exception
				Dim strMessage As String = "Error elaborating DWG format of :" & strFullFileName & vbCrLf & ex.Message
				Me.AddMessageToReport(CStr(Now) & "    " & strMessage)
				strResult = ""

			End Try
		ElseIf strFileExtension = "PDF" Then
			For i As Integer = 0 To fileInfo.Length - 1

			Next i

		Else
			' Any extension not handled above gives an empty result, so nothing is joined.
			strResult = ""
		End If

		Return strResult
	End Function

	''' <summary>
	''' Returns the reciprocal of a view's scale for DWG/DXF export scaling; a view at 0.5 gives 2.
	''' The label match ignores case. With no match, the first view on the sheet is used, and a
	''' sheet with no views returns 0, which the caller treats as no scale.
	''' </summary>
	Private Function getScaleValueForView(cIZSheet As ICApiIronCAD.IZTDSheet, strViewName As String) As Double
		Dim dScale As Double = 0
		Dim cIZViews As Object = cIZSheet.GetTDViews()
		Dim bFound As Boolean = False

		For i As Integer = 0 To cIZViews.length - 1
			Dim iIZView As IZTDView = cIZViews(i)
			If iIZView.Label.ToLower = strViewName.ToLower Then
				dScale = 1 / iIZView.Scale
				bFound = True
				Exit For
			End If
		Next
		If bFound = False Then
			If cIZViews.length > 0 Then dScale = 1 / CType(cIZViews(0), IZTDView).Scale

		End If
		Return dScale


	End Function

	''' <summary>
	''' EXPORT3D reads 69 header lines into structExport in field order. It then opens each listed
	''' scene, fits the view, runs ExportElement on the top element for every enabled format, and
	''' closes the scene. Boolean lines are converted implicitly, so they must read True/False or a
	''' number. A bad line throws to the outer catch, which shows a message box and ends the run.
	''' </summary>
	Private Sub ParseExport3DCMDFile(cStreamReader As System.IO.StreamReader)
		Try

			Dim setting As ICAPI.IZBaseAppSetups
			setting = m_cICapp
			setting.SilentMode = True

			Dim stExport As structExport
			stExport.bAcisEnabled = cStreamReader.ReadLine()
			stExport.strAcisDir = cStreamReader.ReadLine()
			stExport.bAcisKeepInNativeFolder = cStreamReader.ReadLine()
			stExport.iAcisVersion = Val(cStreamReader.ReadLine())

			stExport.bParasolidEnabled = cStreamReader.ReadLine()
			stExport.strParasolidDir = cStreamReader.ReadLine()
			stExport.bParasolidKeepInNativeFolder = cStreamReader.ReadLine()
			stExport.iParasolidVersion = Val(cStreamReader.ReadLine())

			stExport.bStepEnabled = cStreamReader.ReadLine()
			stExport.strStepDir = cStreamReader.ReadLine()
			stExport.bStepKeepInNativeFolder = cStreamReader.ReadLine()
			stExport.iStepVersion = Val(cStreamReader.ReadLine())
			stExport.bStepFixElementNames = cStreamReader.ReadLine()
			stExport.iStepUnit = Val(cStreamReader.ReadLine())

			stExport.bIGESEnabled = cStreamReader.ReadLine()
			stExport.strIGESDir = cStreamReader.ReadLine()
			stExport.bIGESKeepInNativeFolder = cStreamReader.ReadLine()
			stExport.iIGESCustom = Val(cStreamReader.ReadLine())
			stExport.bIGESExportCurves = cStreamReader.ReadLine()
			stExport.bIGESExportSolid = cStreamReader.ReadLine()
			stExport.bIGESTrimSurf = cStreamReader.ReadLine()
			stExport.bIGESNurbs = cStreamReader.ReadLine()

			stExport.bVRMLEnabled = cStreamReader.ReadLine()
			stExport.strVRMLDir = cStreamReader.ReadLine()
			stExport.bVRMLKeepInNativeFolder = cStreamReader.ReadLine()
			stExport.bVRMLMac = cStreamReader.ReadLine()
			stExport.bVRMLPc = cStreamReader.ReadLine()
			stExport.bVRMLUnix = cStreamReader.ReadLine()
			stExport.bVRML2 = cStreamReader.ReadLine()
			stExport.bVRMLCamera = cStreamReader.ReadLine()
			stExport.bVRMLLights = cStreamReader.ReadLine()
			stExport.bVRMLBackground = cStreamReader.ReadLine()
			stExport.bVRMLConvex = cStreamReader.ReadLine()
			stExport.bVRMLMinFile = cStreamReader.ReadLine()
			stExport.bVRMLGroupBymaterial = cStreamReader.ReadLine()
			stExport.bVRMLGZIP = cStreamReader.ReadLine()
			stExport.bVRMLTextures = cStreamReader.ReadLine()
			stExport.bVRMLImagesDirectory = cStreamReader.ReadLine()
			stExport.bVRMLRedimPixel = cStreamReader.ReadLine()
			stExport.bVRMLList = cStreamReader.ReadLine()
			stExport.iVRMLPixel = Val(cStreamReader.ReadLine())
			stExport.iVRMLQuality = Val(cStreamReader.ReadLine())
			stExport.iVRMLConvert = Val(cStreamReader.ReadLine())
			stExport.iVRMLImgFormat = Val(cStreamReader.ReadLine())

			stExport.bSTLEnabled = cStreamReader.ReadLine()
			stExport.strSTLDir = cStreamReader.ReadLine()
			stExport.bSTLKeepInNativeFolder = cStreamReader.ReadLine()
			stExport.bSTLMac = cStreamReader.ReadLine()
			stExport.bSTLPc = cStreamReader.ReadLine()
			stExport.bSTLUnix = cStreamReader.ReadLine()
			stExport.bSTLInBinary = cStreamReader.ReadLine()


			stExport.bOBJEnabled = cStreamReader.ReadLine()
			stExport.strOBJDir = cStreamReader.ReadLine()
			stExport.bOBJKeepInNativeFolder = cStreamReader.ReadLine()
			stExport.bOBJMac = cStreamReader.ReadLine()
			stExport.bOBJPc = cStreamReader.ReadLine()
			stExport.bOBJUnix = cStreamReader.ReadLine()

			stExport.bOBJGroupByMaterial = cStreamReader.ReadLine()
			stExport.bOBJOutputMaterialFile = cStreamReader.ReadLine()
			stExport.bOBJWriteManifest = cStreamReader.ReadLine()
			stExport.bOBJTessellate = cStreamReader.ReadLine()
			stExport.bOBJExportTextureCoord = cStreamReader.ReadLine()
			stExport.iOBJTessellateValue = Val(cStreamReader.ReadLine())

			stExport.bPDF3DEnabled = cStreamReader.ReadLine()
			stExport.strPDF3DDir = cStreamReader.ReadLine()
			stExport.bPDF3DKeepInNativeFolder = cStreamReader.ReadLine()
			stExport.bCatiaV5Enabled = cStreamReader.ReadLine()
			stExport.strCatiaDir = cStreamReader.ReadLine()
			stExport.bCatiaKeepInNativeFolder = cStreamReader.ReadLine()

			' The main window is made visible only when 3D PDF export is on; otherwise it keeps
			' its current state.
			If stExport.bPDF3DEnabled = True Then m_cICapp.Frame.Visible = True

			Dim oIZDoc As ICApiIronCAD.IZDoc = Nothing
			Dim scZSceneDoc As ICApiIronCAD.IZSceneDoc = Nothing
			Dim settings As ICAPI.IZBaseAppSetups = CType(m_cICapp, ICAPI.IZBaseAppSetups)
			Dim strFile As String
			Do
				strFile = cStreamReader.ReadLine()
				If strFile Is Nothing = False Then
					oIZDoc = Nothing
					scZSceneDoc = Nothing
					Try
						oIZDoc = m_cICapp.OpenFile(strFile, False)
						' If the file opens but is not a scene, the cast fails after oIZDoc is
						' set. GetTopElement on the Nothing scene then throws to the outer
						' handler, which ends the list.
						scZSceneDoc = CType(oIZDoc, IZSceneDoc)
						scZSceneDoc.WindowMgr.ActivePane.FitGeometry()
					Catch ex As Exception

					End Try
					If oIZDoc Is Nothing = False Then

						Me.AddMessageToReport(CStr(Now) & "     Elaboration of :" & strFile)
						Dim oTopElement As IZElement
						oTopElement = scZSceneDoc.GetTopElement
						' ExportElement always returns True, so this result carries no
						' information.
						Dim bExportElement As Boolean = ExportElement(oTopElement, strFile, stExport)
						oIZDoc.Close()
					Else
						Me.AddMessageToReport(CStr(Now) & "     Impossible to open " & strFile)

					End If
				End If
			Loop While strFile Is Nothing = False

		Catch ex As Exception
			MessageBox.Show(ex.Message & vbCrLf & "in IPROBatchAddIn.ParseExport3DCMDFile", "IPROBatchAddin", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try


	End Sub

	''' <summary>
	''' Exports one element to every enabled format in the fixed order 3D PDF, CATProduct, ACIS,
	''' Parasolid, STEP, IGES, STL, VRML, OBJ, each through the path-choosing overload below. Format
	''' options are written into the application's shared export setups just before each export, so
	''' they stay set for later formats and later files. Only successes are logged; a failed format
	''' leaves no report line.
	''' </summary>
	Private Function ExportElement(cIZElm As IZElement, strSceneName As String, stParamExport As structExport) As Boolean
		Dim strExtension As String = ""
		Dim oIZType As ICApiIronCAD.eZModelType
		Dim setting As ICAPI.IZBaseAppSetups = CType(m_cICapp, ICAPI.IZBaseAppSetups)
		setting.SilentMode = True

		' 3D PDF and CATProduct need an API version above 17; for example, "18.1" passes and
		' "17.0" does not.
		If Val(m_cICapp.ApiVersion) > 17 Then
			If stParamExport.bPDF3DEnabled = True Then
				oIZType = eZModelType.Z_MODEL_3DPDF
				strExtension = ".pdf"
				If ExportElement(cIZElm, strSceneName, stParamExport.bPDF3DKeepInNativeFolder, stParamExport.strPDF3DDir, oIZType, strExtension) = True Then
					Me.AddMessageToReport(CStr(Now) & "     " & strSceneName & " exported as " & strExtension)
				End If
			End If
			If stParamExport.bCatiaV5Enabled = True Then
				oIZType = eZModelType.Z_MODEL_CATPRODUCT
				strExtension = ".CATProduct"
				If ExportElement(cIZElm, strSceneName, stParamExport.bCatiaKeepInNativeFolder, stParamExport.strCatiaDir, oIZType, strExtension) = True Then
					Me.AddMessageToReport(CStr(Now) & "     " & strSceneName & " exported as " & strExtension)
				End If
			End If
		End If

		'ACIS export
		If stParamExport.bAcisEnabled = True Then
			' The version number from the command file is cast straight to the model-type enum, so
			' it must be a value of that enum.
			oIZType = CType(stParamExport.iAcisVersion, eZModelType)
			strExtension = ".Sat"
			If ExportElement(cIZElm, strSceneName, stParamExport.bAcisKeepInNativeFolder, stParamExport.strAcisDir, oIZType, strExtension) = True Then
				Me.AddMessageToReport(CStr(Now) & "     " & strSceneName & " exported as " & strExtension)
			End If
		End If

		'Parasolid export
		If stParamExport.bParasolidEnabled = True Then
			oIZType = CType(stParamExport.iParasolidVersion, eZModelType)
			strExtension = ".x_t"
			If ExportElement(cIZElm, strSceneName, stParamExport.bParasolidKeepInNativeFolder, stParamExport.strParasolidDir, oIZType, strExtension) = True Then
				Me.AddMessageToReport(CStr(Now) & "     " & strSceneName & " exported as " & strExtension)
			End If
		End If

		'STEP Export
		If stParamExport.bStepEnabled = True Then
			oIZType = CType(stParamExport.iStepVersion, eZModelType)
			setting.StepExportSetup.ExportUnit = CType(stParamExport.iStepUnit, eZSTEPExportUnit)
			strExtension = ".stp"
			' Name fixing runs before the STEP export and changes element names in the open scene,
			' so the IGES, STL, VRML and OBJ exports that follow also see the fixed names.
			If stParamExport.bStepFixElementNames = True Then FixElementName(cIZElm)
			If ExportElement(cIZElm, strSceneName, stParamExport.bStepKeepInNativeFolder, stParamExport.strStepDir, oIZType, strExtension) = True Then
				Me.AddMessageToReport(CStr(Now) & "     " & strSceneName & " exported as " & strExtension)
			End If
		End If

		'IGES Export
		If stParamExport.bIGESEnabled = True Then
			setting.IgesExportSetup.AllSurfaceAsNurbs = stParamExport.bIGESNurbs
			setting.IgesExportSetup.CustomizationFavor = CType(stParamExport.iIGESCustom, eZIgesCustomizationFavor)
			' Output format priority is solid, then trimmed surface, otherwise curves.
			If stParamExport.bIGESExportSolid = True Then
				setting.IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_SOLID
			ElseIf stParamExport.bIGESTrimSurf = True Then
				setting.IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_TRIMMED_SURFACE
			Else
				setting.IgesExportSetup.OutputFormat = eZIgesOutputFormat.Z_IGES_CURVE
			End If
			oIZType = eZModelType.Z_MODEL_IGES
			strExtension = ".igs"


			If ExportElement(cIZElm, strSceneName, stParamExport.bIGESKeepInNativeFolder, stParamExport.strIGESDir, oIZType, strExtension) = True Then
				Me.AddMessageToReport(CStr(Now) & "     " & strSceneName & " exported as " & strExtension)
			End If
		End If

		'STL Export
		If stParamExport.bSTLEnabled = True Then
			oIZType = eZModelType.Z_MODEL_STEREOLITHOGRAPHY
			strExtension = ".stl"
			setting.StlExportSetup.Binary = stParamExport.bSTLInBinary
			' End-of-line priority is PC, then Mac, otherwise Unix; VRML and OBJ use the same
			' rule.
			If stParamExport.bSTLPc = True Then
				setting.StlExportSetup.EndOfLine = eZEndOfLineType.Z_PC
			ElseIf stParamExport.bSTLMac = True Then
				setting.StlExportSetup.EndOfLine = eZEndOfLineType.Z_MAC
			Else
				setting.StlExportSetup.EndOfLine = eZEndOfLineType.Z_UNIX
			End If

			If ExportElement(cIZElm, strSceneName, stParamExport.bSTLKeepInNativeFolder, stParamExport.strSTLDir, oIZType, strExtension) = True Then
				Me.AddMessageToReport(CStr(Now) & "     " & strSceneName & " exported as " & strExtension)
			End If
		End If

		'VRML Export
		If stParamExport.bVRMLEnabled = True Then
			oIZType = eZModelType.Z_MODEL_VRML
			strExtension = ".wrl"
			If stParamExport.bVRMLPc = True Then
				setting.WrlExportSetup.EndOfLine = eZEndOfLineType.Z_PC
			ElseIf stParamExport.bVRMLMac = True Then
				setting.WrlExportSetup.EndOfLine = eZEndOfLineType.Z_MAC
			Else
				setting.WrlExportSetup.EndOfLine = eZEndOfLineType.Z_UNIX
			End If

			setting.WrlExportSetup.ConvertedImageType = CType(stParamExport.iVRMLImgFormat, eZVRMImageExportType)
			setting.WrlExportSetup.ExportGZIP = stParamExport.bVRMLGZIP
			setting.WrlExportSetup.GroupObjectsByMaterial = stParamExport.bVRMLGroupBymaterial
			setting.WrlExportSetup.JpegQuality = stParamExport.iVRMLQuality
			setting.WrlExportSetup.MakeAllPolygonsVertex = stParamExport.bVRMLConvex
			setting.WrlExportSetup.MaxPixelNumForResizeImage = stParamExport.iVRMLPixel
			setting.WrlExportSetup.MinimizeFileSize = stParamExport.bVRMLMinFile
			setting.WrlExportSetup.OutputBackground = stParamExport.bVRMLBackground
			setting.WrlExportSetup.OutputCamera = stParamExport.bVRMLCamera
			setting.WrlExportSetup.OutputLights = stParamExport.bVRMLLights
			setting.WrlExportSetup.OutputTextureData = stParamExport.bVRMLTextures
			setting.WrlExportSetup.OutputTextureImage = stParamExport.bVRMLImagesDirectory
			' The texture manifest follows the same textures flag as the texture data.
			setting.WrlExportSetup.OutputTextureManifest = stParamExport.bVRMLTextures
			setting.WrlExportSetup.ResizeImage = stParamExport.bVRMLRedimPixel
			setting.WrlExportSetup.TextureConvertType = CType(stParamExport.iVRMLConvert, eZTextureConvertType)
			' The stored flag is applied inverted: a True bVRML2 line sets VRML20 to False.
			setting.WrlExportSetup.VRML20 = Not (stParamExport.bVRML2)

			If ExportElement(cIZElm, strSceneName, stParamExport.bVRMLKeepInNativeFolder, stParamExport.strVRMLDir, oIZType, strExtension) = True Then
				Me.AddMessageToReport(CStr(Now) & "     " & strSceneName & " exported as " & strExtension)
			End If

		End If

		'OBJ Export
		If stParamExport.bOBJEnabled = True Then
			oIZType = eZModelType.Z_MODEL_WAVEFRONG_OBJ
			strExtension = ".obj"
			If stParamExport.bOBJPc = True Then
				setting.ObjExportSetup.EndOfLine = eZEndOfLineType.Z_PC
			ElseIf stParamExport.bOBJMac = True Then
				setting.ObjExportSetup.EndOfLine = eZEndOfLineType.Z_MAC
			Else
				setting.ObjExportSetup.EndOfLine = eZEndOfLineType.Z_UNIX
			End If
			setting.ObjExportSetup.GroupObjectsByMaterial = stParamExport.bOBJGroupByMaterial
			setting.ObjExportSetup.MaxVertexNumForTessellate = stParamExport.iOBJTessellateValue
			setting.ObjExportSetup.OutputMaterialFile = stParamExport.bOBJOutputMaterialFile
			setting.ObjExportSetup.OutputTextureCoordinate = stParamExport.bOBJExportTextureCoord
			setting.ObjExportSetup.OutputTextureManifest = stParamExport.bOBJWriteManifest
			setting.ObjExportSetup.Tessellate = stParamExport.bOBJTessellate

			Dim strExportedFile As String = ""
			' The OBJ call passes strExportedFile by reference, so the written path comes back for
			' the material-path rewrite.
			If ExportElement(cIZElm, strSceneName, stParamExport.bOBJKeepInNativeFolder, stParamExport.strOBJDir, oIZType, strExtension, strExportedFile) = True Then
				Me.AddMessageToReport(CStr(Now) & "     " & strSceneName & " exported as " & strExtension)
				If (strExportedFile = "") = False Then
					If System.IO.File.Exists(strExportedFile) Then FixOBJMaterialPath(strExportedFile)

				End If
			End If
		End If

		Return True

	End Function

	''' <summary>
	''' Replaces each of 13 characters with an underscore: backslash, &lt; &gt; / ? : ; * | , = '
	''' and the double quote. For example, "Bolt M8:1" becomes "Bolt M8_1", and names without any of
	''' them are left as they are. Assemblies and elements of unknown type are walked recursively
	''' through GetChildren; other element types are not descended into.
	''' </summary>
	Private Sub FixElementName(cIZElement As IZElement)
		Dim strElementName As String
		Dim strNewName As String
		If cIZElement.Name.Contains("\") Or cIZElement.Name.Contains("<") Or cIZElement.Name.Contains(">") Or cIZElement.Name.Contains("/") Or cIZElement.Name.Contains("?") Or cIZElement.Name.Contains(":") Or cIZElement.Name.Contains(";") Or cIZElement.Name.Contains("*") Or cIZElement.Name.Contains("|") Or cIZElement.Name.Contains(",") Or cIZElement.Name.Contains("=") Or cIZElement.Name.Contains("'") Or cIZElement.Name.Contains("""") Then
			strElementName = cIZElement.Name
			strNewName = strElementName
			strNewName = strNewName.Replace("\", "_")
			strNewName = strNewName.Replace(">", "_")
			strNewName = strNewName.Replace("<", "_")
			strNewName = strNewName.Replace("/", "_")
			strNewName = strNewName.Replace("?", "_")
			strNewName = strNewName.Replace(":", "_")
			strNewName = strNewName.Replace(";", "_")
			strNewName = strNewName.Replace("*", "_")
			strNewName = strNewName.Replace("|", "_")
			strNewName = strNewName.Replace(",", "_")
			strNewName = strNewName.Replace("=", "_")
			strNewName = strNewName.Replace("'", "_")
			strNewName = strNewName.Replace("""", "_")

			cIZElement.Name = strNewName

		End If

		If cIZElement.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or cIZElement.Type = eZElementType.Z_ELEMENT_UNKNOWN Then
			Dim ocIzArray As Object = cIZElement.GetChildren
			If ocIzArray Is Nothing = False Then
				For i As Integer = 0 To ocIzArray.length - 1
					Dim oElement As IZElement = ocIzArray(i)
					FixElementName(oElement)
				Next
			End If

		End If

	End Sub

	Private Sub FixOBJMaterialPath(strFile As String)
		Try
			Dim strTempFile As String
			strTempFile = strFile & ".tmp"
			System.IO.File.Move(strFile, strTempFile)

			Dim s2 As New System.IO.StreamWriter(strFile, False, System.Text.Encoding.Default)
			Dim s As New System.IO.StreamReader(strTempFile, System.Text.Encoding.Default)
			Dim strLine As String = ""
			Do
				strLine = s.ReadLine()
				If strLine Is Nothing = False Then
					If strLine.StartsWith("mtllib") Then
						Dim strMtlFileName As String = strLine.Replace("mtllib", "")
						Dim strMtlFileNameOnly As String = System.IO.Path.GetFileName(strMtlFileName)
						s2.WriteLine("mtllib " & strMtlFileNameOnly)
					Else
						s2.WriteLine(strLine)
					End If
				End If
			Loop While strLine Is Nothing = False

			s.Close()
			s2.Flush()
			s2.Close()
			System.IO.File.Delete(strTempFile)
		Catch ex As Exception


		End Try


	End Sub

	''' <summary>
	''' Chooses the folder: the given directory (created if missing), or the scene's own folder when
	''' keeping the native folder. If &lt;base&gt;&lt;ext&gt; already exists there, it finds a free
	''' base name by adding _1, _2 and so on, then calls Export on the element as an assembly or a
	''' part. Example: scene C:\m\Pump.ics with STEP and the native folder, where Pump.stp exists,
	''' exports to C:\m\Pump_1. Other element types, an empty directory with the native folder off,
	''' and any exception return False.
	''' </summary>
	Private Function ExportElement(cIZElm As IZElement, strSceneName As String, bKeepInNativeFolder As Boolean, strTxtDir As String, uType As eZModelType, strExtension As String, Optional ByRef strExportedFile As String = "") As Boolean
		Dim bExported As Boolean = False
		'Scene's path

		Try
			Dim strPath As String = ""
			If bKeepInNativeFolder = False Then
				strPath = strTxtDir
				If System.IO.Directory.Exists(strPath) = False Then
					System.IO.Directory.CreateDirectory(strPath)
				End If
			Else
				strPath = ""
			End If


			Dim strDirectoryToSave As String
			If strPath = "" Then
				Dim oInfo As New System.IO.FileInfo(strSceneName)
				strDirectoryToSave = oInfo.DirectoryName
			Else
				strDirectoryToSave = strPath
			End If

			Dim strBaseFileName As String = System.IO.Path.GetFileNameWithoutExtension(strSceneName)

			Dim iNumFileToElaborate As Integer = 0
			Dim strSpecFile As String = ""

			Do
				If System.IO.File.Exists(strDirectoryToSave & "\" & strBaseFileName & strSpecFile & strExtension) = True Then
					iNumFileToElaborate = iNumFileToElaborate + 1
					strSpecFile = "_" & iNumFileToElaborate
				Else
					Exit Do
				End If
			Loop While True

			Dim iPart As IZPart = Nothing
			Dim iAssembly As IZAssembly = Nothing

			If cIZElm.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or cIZElm.Type = eZElementType.Z_ELEMENT_UNKNOWN Then
				iAssembly = CType(cIZElm, IZAssembly)
			ElseIf cIZElm.Type = eZElementType.Z_ELEMENT_PART Or cIZElm.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
				iPart = CType(cIZElm, IZPart)
			Else
				GoTo LabelNormalExit
			End If


			' Export receives the path without an extension. strExtension is used only for the
			' collision check and the reported path.
			If iAssembly Is Nothing = False Then iAssembly.Export(strDirectoryToSave & "\" & strBaseFileName & strSpecFile, uType)
			If iPart Is Nothing = False Then iPart.Export(strDirectoryToSave & "\" & strBaseFileName & strSpecFile, uType)
			strExportedFile = strDirectoryToSave & "\" & strBaseFileName & strSpecFile & strExtension
			bExported = True

		Catch ex As Exception

			GoTo LabelNormalExit
		End Try
LabelNormalExit:
		Return (bExported)
	End Function


	Private Sub ParseImport3DCMDFile(cStreamReader As System.IO.StreamReader)
		Dim cSceneIC As ICApiIronCAD.IZSceneDoc = Nothing
		Dim cDoc3D As ICApiIronCAD.IZDoc = Nothing
		Dim strDir As String = ""
		Dim strScenaIC As String = ""
		Try
			Dim setting As ICAPI.IZBaseAppSetups
			setting = m_cICapp
			setting.SilentMode = True
			m_cICapp.Frame.Visible = False

			' The flag lines are converted to Boolean implicitly from their text.
			Dim bSingleSceneMode As Boolean = cStreamReader.ReadLine
			Dim strDirScene As String = cStreamReader.ReadLine()
			Dim bSceneInDir As Boolean = cStreamReader.ReadLine

			Dim str3DFile As String
			Do
				str3DFile = cStreamReader.ReadLine
				If str3DFile Is Nothing = False Then
					Me.AddMessageToReport(CStr(Now) & "    Start elaboration of " & str3DFile)
					If bSingleSceneMode = True Then
						If cSceneIC Is Nothing Then
							If System.IO.File.Exists(strDirScene) = True Then
								Try
									cSceneIC = m_cICapp.OpenFile(strDirScene, False)
								Catch ex As Exception
									Me.AddMessageToReport(CStr(Now) & "    Unable to open :" & strDirScene)
								End Try
							Else
								Try
									' If creation fails, the failure is logged; cSceneIC stays
									' Nothing, so the next file tries again.
									cSceneIC = m_cICapp.OpenNewDoc(eZDocType.Z_SCENE, False, True, "IronCad Blue.ics")
								Catch ex As Exception
									Me.AddMessageToReport(CStr(Now) & "    Unable to create :" & strDirScene)
								End Try
							End If
						End If
						If cSceneIC Is Nothing = False Then
							Dim iel As IZElement = Nothing
							cDoc3D = cSceneIC
							Try
								iel = cSceneIC.ImportModel(str3DFile, False)
							Catch ex As Exception
								Me.AddMessageToReport(CStr(Now) & "    Error Importing: :" & strDirScene)
							End Try

						End If
					Else
						Dim oInfo As New System.IO.FileInfo(str3DFile)
						If bSceneInDir = True Then
							strDir = oInfo.DirectoryName
						Else
							strDir = strDirScene


							If System.IO.Directory.Exists(strDir) = False Then
								System.IO.Directory.CreateDirectory(strDir)
							End If
						End If
						' For example, C:\in\Gear.step gives Gear.ics, saved in C:\in or in the
						' given folder depending on the third header line.
						strScenaIC = System.IO.Path.GetFileNameWithoutExtension(oInfo.Name) & ".ics"

						Dim oSceneIC As ICApiIronCAD.IZSceneDoc = Nothing
						Try
							oSceneIC = m_cICapp.OpenNewDoc(eZDocType.Z_SCENE, False, True, "IronCad Blue.ics")
						Catch ex As Exception

						End Try

						cDoc3D = oSceneIC
						If oSceneIC Is Nothing = True Then
							Me.AddMessageToReport(CStr(Now) & "    Unable to create :" & strDir & "\" & strScenaIC)
						End If

						Dim iel As IZElement = Nothing
						Try
							' When no scene was created, this call throws on Nothing and is
							' logged, and the save below fails inside its own empty handler.
							iel = oSceneIC.ImportModel(str3DFile, False)
						Catch ex As Exception
							Me.AddMessageToReport(CStr(Now) & "    Unable to create :" & strDir & "\" & strScenaIC)
							If cDoc3D Is Nothing = False Then cDoc3D.Close()
						End Try
						Try
							cDoc3D.SaveAs(strDir & "\" & strScenaIC)
							cDoc3D.Close()
						Catch ex As Exception
						End Try
					End If
				End If
			Loop While str3DFile Is Nothing = False

			' The single scene is saved once, after all files. If the scene never opened, cDoc3D
			' is Nothing and the failed save is ignored.
			If bSingleSceneMode = True Then
				Try
					cDoc3D.SaveAs(strDirScene)
					cDoc3D.Close()
				Catch ex As Exception

				End Try

			End If
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' CHANGE_SOURCE: the first line is a folder, and each following line is a drawing. The
	''' drawing's first linked scene is pointed to the file of the same name in that folder, then
	''' the views are updated and the drawing is saved and closed.
	''' </summary>
	Private Sub ParseChangeSourceCMDFile(cStreamReader As System.IO.StreamReader)
		Dim strFileName As String

		Try
			Dim setting As ICAPI.IZBaseAppSetups
			setting = m_cICapp
			setting.SilentMode = True
			m_cICapp.Frame.Visible = False

			Dim strNewFileName As String = cStreamReader.ReadLine()


			If m_cICapp Is Nothing = False Then
				strFileName = ""

				Do
					Dim cICDoc As IZDoc = Nothing
					strFileName = cStreamReader.ReadLine()
					If strFileName Is Nothing = False Then
						Me.AddMessageToReport(CStr(Now) & "    Start elaboration of " & strFileName)
						Try
							cICDoc = m_cICapp.OpenFile(strFileName, False)
						Catch ex As Exception

						End Try

						If cICDoc Is Nothing = True Then
							Me.AddMessageToReport(CStr(Now) & "    Impossible to open " & strFileName)

						Else
							Try
								' Works on ActiveDoc instead of cICDoc, relying on the opened
								' drawing being the active document.
								Dim cICTDDoc As IZDrawingDoc = m_cICapp.ActiveDoc
								If cICTDDoc.GetLinkedScenesCount > 0 Then

									Dim iArray As Object

									Dim iIZTDLinkedScene As ICApiIronCAD.IZTDLinkedScene
									Dim strScenaName As String
									Dim strScenaNameOnly As String
									Dim strNewFullFileName As String

									iArray = cICTDDoc.GetLinkedScenes
									iIZTDLinkedScene = iArray(0)
									strScenaName = iIZTDLinkedScene.FullPathName


									strScenaNameOnly = System.IO.Path.GetFileName(strScenaName)

									strNewFullFileName = strNewFileName & "\" & strScenaNameOnly
									' Doubled backslashes are collapsed unless the path begins
									' with two backslashes, as a network path does. Example:
									' folder D:\new\ and scene Asm.ics give D:\new\\Asm.ics, which
									' becomes D:\new\Asm.ics.
									If strNewFullFileName.StartsWith("\\") = False Then strNewFullFileName = strNewFullFileName.Replace("\\", "\")

									Try
										iIZTDLinkedScene.ChangeSource(strNewFullFileName, True)
										Me.AddMessageToReport(CStr(Now) & "      Linked Scene " & strScenaName & " replaced by " & strNewFullFileName & vbCrLf)

										cICTDDoc.UpdateAll()
										m_cICapp.ActiveDoc.Save()


										Me.AddMessageToReport(CStr(Now) & "      " & strFileName & " Saved Succesfully ")

									Catch ex As Exception
										Me.AddMessageToReport(CStr(Now) & "      <<Error Replacing " & strScenaName & " with " & strNewFullFileName & " >>" & vbCrLf)
									End Try

									System.Windows.Forms.Application.DoEvents()
								Else
									Me.AddMessageToReport(CStr(Now) & "      No Linked Scene found in " & strFileName & vbCrLf)
								End If
							Catch ex As Exception
								Me.AddMessageToReport(CStr(Now) & "      <<Error: " & ex.Message & " >>" & vbCrLf)
							End Try
							cICDoc.SetModifiedFlag(False)
							cICDoc.Close2(True)

						End If
					End If
				Loop While strFileName Is Nothing = False
			End If
		Catch ex As Exception

		End Try
	End Sub


	''' <summary>
	''' Removes the previous report so each session starts with an empty one; a missing file is not
	''' an error.
	''' </summary>
	Private Sub DeleteBatchReport()
		Dim strReportFileName As String
		strReportFileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchReport.dat"
		If System.IO.File.Exists(strReportFileName) = True Then
			System.IO.File.Delete(strReportFileName)
		End If
	End Sub

	''' <summary>
	''' Appends one entry to %TEMP%\IPROBatchReport.dat, creating the file first if needed. The
	''' writer is opened and closed for every message, so earlier entries are already on disk if a
	''' later step fails. WriteLine after the added vbCrLf leaves a blank line after each entry.
	''' </summary>
	Private Sub AddMessageToReport(strMessage As String)
		Dim strReportFileName As String
		strReportFileName = My.Computer.FileSystem.SpecialDirectories.Temp & "\IPROBatchReport.dat"


		If System.IO.File.Exists(strReportFileName) = False Then
			Dim oFileStream As IO.FileStream = System.IO.File.Create(strReportFileName)
			oFileStream.Close()
		End If
		Dim oStreamWriter As IO.TextWriter = System.IO.File.AppendText(strReportFileName)
		oStreamWriter.WriteLine(strMessage & vbCrLf)
		oStreamWriter.Close()

	End Sub

	''' <summary>
	''' One 2D export type, read from 23 lines of the EXPORT2D header. Its properties are plain
	''' holders; their meaning lives in ParseExport2DCMDFile and joinSheetFiles.
	''' </summary>
	Private Class ExportSetting
		Private m_iType As Integer
		Public Property Type() As Integer
			Get
				Return m_iType
			End Get
			Set(ByVal value As Integer)
				m_iType = value
			End Set
		End Property
		Private m_strTypeName As String
		Public Property TypeName() As String
			Get
				Return m_strTypeName
			End Get
			Set(ByVal value As String)
				m_strTypeName = value
			End Set
		End Property

		''' <summary>
		''' Mode 0 makes JoinRowCol a divisor of the file count; any other value makes it the number
		''' of files per row.
		''' </summary>
		Private m_bJoinMode As Integer
		Public Property JoinMode() As Integer
			Get
				Return m_bJoinMode
			End Get
			Set(ByVal value As Integer)
				m_bJoinMode = value
			End Set
		End Property

		Private m_iJoinRowCol As Integer
		Public Property JoinRowCol() As Integer
			Get
				Return m_iJoinRowCol
			End Get
			Set(ByVal value As Integer)
				m_iJoinRowCol = value
			End Set
		End Property

		Private m_bScaleBasedOnScale As Boolean
		Public Property ScaleBasedOnViewScale() As Boolean
			Get
				Return m_bScaleBasedOnScale
			End Get
			Set(ByVal value As Boolean)
				m_bScaleBasedOnScale = value
			End Set
		End Property

		Private m_bExportOnlyJoinedFile As Boolean
		Public Property ExportOnlyJoinedFile() As Boolean
			Get
				Return m_bExportOnlyJoinedFile
			End Get
			Set(ByVal value As Boolean)
				m_bExportOnlyJoinedFile = value
			End Set
		End Property

		Private m_strExtension As String
		Public Property FileExtension() As String
			Get
				Return m_strExtension
			End Get
			Set(ByVal value As String)
				m_strExtension = value
			End Set
		End Property
		Private m_bEnabled As Boolean
		Public Property Enabled() As Boolean
			Get
				Return m_bEnabled
			End Get
			Set(ByVal value As Boolean)
				m_bEnabled = value
			End Set
		End Property

		Private m_bJoinSheets As Boolean

		Public Property JoinSheets() As Boolean
			Get
				Return m_bJoinSheets
			End Get
			Set(ByVal value As Boolean)
				m_bJoinSheets = value
			End Set
		End Property

		''' <summary>
		''' Holds the command-file codes 1, 2 or -1, mapped to a curve representation when the sheet
		''' is exported.
		''' </summary>
		Private m_iCurveType As Integer
		Public Property CurveType() As Integer
			Get
				Return m_iCurveType
			End Get
			Set(ByVal value As Integer)
				m_iCurveType = value
			End Set
		End Property

		Private m_bIgnoreScale As Boolean

		Public Property IgnoreScale() As Boolean
			Get
				Return m_bIgnoreScale
			End Get
			Set(ByVal value As Boolean)
				m_bIgnoreScale = value
			End Set
		End Property

		Private m_bUseICPrefix As Boolean
		Public Property UseICPrefix() As Boolean
			Get
				Return m_bUseICPrefix
			End Get
			Set(ByVal value As Boolean)
				m_bUseICPrefix = value
			End Set
		End Property

		Private m_bExportColors As Boolean
		Public Property ExportColors() As Boolean
			Get
				Return m_bExportColors
			End Get
			Set(ByVal value As Boolean)
				m_bExportColors = value
			End Set
		End Property


		Private m_bExportInLayers As Boolean
		Public Property ExportInLayers() As Boolean
			Get
				Return m_bExportInLayers
			End Get
			Set(ByVal value As Boolean)
				m_bExportInLayers = value
			End Set
		End Property

		Private m_bAllSheets As Boolean
		Public Property ExportAllSheets() As Boolean
			Get
				Return m_bAllSheets
			End Get
			Set(ByVal value As Boolean)
				m_bAllSheets = value
			End Set
		End Property

		Private m_bUseTheSameFolder As Boolean
		Public Property ExportInTheSameFolder() As Boolean
			Get
				Return m_bUseTheSameFolder
			End Get
			Set(ByVal value As Boolean)
				m_bUseTheSameFolder = value
			End Set
		End Property

		Private m_strFolderName As String
		Public Property FolderName() As String
			Get
				Return m_strFolderName
			End Get
			Set(ByVal value As String)
				m_strFolderName = value
			End Set
		End Property

		''' <summary>
		''' Replaced with a path under %TEMP%\IPROExport2D for settings that join sheets.
		''' </summary>
		Private m_strTempFolder As String
		Public Property TEMPFolder() As String
			Get
				Return m_strTempFolder
			End Get
			Set(ByVal value As String)
				m_strTempFolder = value
			End Set
		End Property

		Private m_strSheets As String
		Public Property SheetsToExport() As String
			Get
				Return m_strSheets
			End Get
			Set(ByVal value As String)
				m_strSheets = value
			End Set
		End Property

		Private m_iDPI As Integer
		Public Property DPI() As Integer
			Get
				Return m_iDPI
			End Get
			Set(ByVal value As Integer)
				m_iDPI = value
			End Set
		End Property


		''' <summary>
		''' Fixed export scale passed to SetDwgDxfBasedOnViewScale; 0 means no scale is set.
		''' </summary>
		Private m_dScale As Double
		Public Property Scale() As Double
			Get
				Return m_dScale
			End Get
			Set(ByVal value As Double)
				m_dScale = value
			End Set
		End Property


		Private m_strViewScaleName As String
		Public Property ViewScaleName() As String
			Get
				Return m_strViewScaleName
			End Get
			Set(ByVal value As String)
				m_strViewScaleName = value
			End Set
		End Property


		Private m_bScaleBasedOnScaleName As Boolean
		Public Property ScaleBasedOnViewName() As Boolean
			Get
				Return m_bScaleBasedOnScaleName
			End Get
			Set(ByVal value As Boolean)
				m_bScaleBasedOnScaleName = value
			End Set
		End Property


	End Class

	''' <summary>
	''' Settings for EXPORT3D, filled by ParseExport3DCMDFile from 69 consecutive lines in exactly
	''' this field order. Changing the reading order changes the command-file layout the reader
	''' expects.
	''' </summary>
	Public Structure structExport
		Dim bAcisEnabled As Boolean
		Dim strAcisDir As String
		Dim bAcisKeepInNativeFolder As Boolean
		Dim iAcisVersion As Integer

		Dim bParasolidEnabled As Boolean
		Dim strParasolidDir As String
		Dim bParasolidKeepInNativeFolder As Boolean
		Dim iParasolidVersion As Integer

		Dim bStepEnabled As Boolean
		Dim strStepDir As String
		Dim bStepKeepInNativeFolder As Boolean
		Dim iStepVersion As Integer
		Dim bStepFixElementNames As Boolean
		Dim iStepUnit As Integer

		Dim bIGESEnabled As Boolean
		Dim strIGESDir As String
		Dim bIGESKeepInNativeFolder As Boolean
		Dim iIGESCustom As Integer
		Dim bIGESExportCurves As Boolean
		Dim bIGESExportSolid As Boolean
		Dim bIGESTrimSurf As Boolean
		Dim bIGESNurbs As Boolean

		Dim bVRMLEnabled As Boolean
		Dim strVRMLDir As String
		Dim bVRMLKeepInNativeFolder As Boolean
		Dim bVRMLMac As Boolean
		Dim bVRMLPc As Boolean
		Dim bVRMLUnix As Boolean
		''' <summary>
		''' Applied inverted: True sets the VRML20 export option to False.
		''' </summary>
		Dim bVRML2 As Boolean
		Dim bVRMLCamera As Boolean
		Dim bVRMLLights As Boolean
		Dim bVRMLBackground As Boolean
		Dim bVRMLConvex As Boolean
		Dim bVRMLMinFile As Boolean
		Dim bVRMLGroupBymaterial As Boolean
		Dim bVRMLGZIP As Boolean
		Dim bVRMLTextures As Boolean
		Dim bVRMLImagesDirectory As Boolean
		Dim bVRMLRedimPixel As Boolean
		Dim bVRMLList As Boolean
		Dim iVRMLPixel As Integer
		Dim iVRMLQuality As Integer
		Dim iVRMLConvert As Integer
		Dim iVRMLImgFormat As Integer

		Dim bSTLEnabled As Boolean
		Dim strSTLDir As String
		Dim bSTLKeepInNativeFolder As Boolean
		Dim bSTLMac As Boolean
		Dim bSTLPc As Boolean
		Dim bSTLUnix As Boolean
		Dim bSTLInBinary As Boolean

		Dim bOBJEnabled As Boolean
		Dim strOBJDir As String
		Dim bOBJKeepInNativeFolder As Boolean
		Dim bOBJMac As Boolean
		Dim bOBJPc As Boolean
		Dim bOBJUnix As Boolean

		Dim bOBJGroupByMaterial As Boolean
		Dim bOBJOutputMaterialFile As Boolean
		Dim bOBJWriteManifest As Boolean
		Dim bOBJTessellate As Boolean
		Dim bOBJExportTextureCoord As Boolean
		Dim iOBJTessellateValue As Integer

		Dim bPDF3DEnabled As Boolean
		Dim strPDF3DDir As String
		Dim bPDF3DKeepInNativeFolder As Boolean

		Dim bCatiaV5Enabled As Boolean
		Dim strCatiaDir As String
		Dim bCatiaKeepInNativeFolder As Boolean

	End Structure

End Class
