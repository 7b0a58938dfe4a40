' Part 022 (TalreNia, part numbering): each job run from ApplyNumberingToElements, its dialog driven
' like a user drives it, the result read back from the stand-in elements and the numbering files.
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

' Alone: the tests point HKCU at their own folder and drive modal dialogs.
<CollectionDefinition("Part022", DisableParallelization:=True)>
Public Class Part022Collection
End Class

''' <summary>
''' Joins the collection defined above, so these tests never run alongside each other.
''' </summary>
<Collection("Part022")>
Public Class Part022_Tests
    Implements IDisposable
    ''' <summary>
    ''' A unique temporary folder per test instance. It serves as both the numbering and the prefs
    ''' folder and is deleted in Dispose.
    ''' </summary>
    Private ReadOnly m_strDir As String = Path.Combine(Path.GetTempPath(), "Part022_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Dim strData As String = AppDomain.CurrentDomain.BaseDirectory
        ' Climbs from the test binary's folder through its parents until one of them holds
        ' data/Prefs.
        Do Until Directory.Exists(Path.Combine(strData, "data", "Prefs"))
            strData = Path.GetDirectoryName(strData.TrimEnd("/"c, "\"c))
        Loop
        For Each strFile As String In Directory.GetFiles(Path.Combine(strData, "data", "Prefs"), "*.dat", SearchOption.AllDirectories)
            ' Each .dat keeps its path relative to data/Prefs, so a file under
            ' data/Prefs/FileNumbering lands under m_strDir/FileNumbering, where NumberingFile
            ' reads it.
            Dim strTarget As String = m_strDir & strFile.Substring(Path.Combine(strData, "data", "Prefs").Length)
            Directory.CreateDirectory(Path.GetDirectoryName(strTarget))
            File.Copy(strFile, strTarget)
        Next
        ' Opened with the code's own key path: Mono's registry keeps one cache per path string.
        Using cKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\IronPROXT\\")
            ' Both values point at the copied folder, so the dialogs read and write only this
            ' test's files.
            cKey.SetValue("NumberingDir", m_strDir)
            cKey.SetValue("PrefsDir", m_strDir)
        End Using
        ' Storing index 0 for both starts each test with the first project and serial selected,
        ' whatever an earlier test left saved.
        SaveSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", "0")
        SaveSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", "0")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_strDir, True)
    End Sub

    ' Runs act on the dialog once it is shown (in the modal loop of whoever opens it).
    Private Shared Sub WhenShown(strForm As String, act As Action(Of Form))
        ' The dialog opens modally inside the call under test. This WinForms timer ticks on the UI
        ' thread within that modal loop, polling every 50 ms until the form is visible, then stops
        ' so act runs once.
        Dim cTimer As New Timer With {.Interval = 50}
        AddHandler cTimer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        ' A form is matched by its Name or its type name and must
                                        ' be visible, so a form that is not yet shown is not
                                        ' driven.
                                        If (f.Name = strForm Or f.GetType().Name = strForm) And f.Visible Then
                                            cTimer.Stop()
                                            Try
                                                act(f)
                                            Catch ex As Exception
                                                f.Close()   ' a failing step fails the test's checks instead of leaving the dialog open
                                            End Try
                                            Exit For
                                        End If
                                    Next
                                End Sub
        cTimer.Start()
    End Sub

    Private Shared Function Ctl(Of T As Control)(f As Form, strName As String) As T
        ' Takes the first match of a recursive search, so controls nested in panels or tabs are
        ' found. With no match, indexing throws inside act, and WhenShown then closes the form.
        Return CType(f.Controls.Find(strName, True)(0), T)
    End Function

    Private Function NumberingFile(strName As String) As String
        ' Reads the whole file after the job ran, so the asserts see exactly what was written
        ' under FileNumbering in the test folder.
        Return File.ReadAllText(Path.Combine(m_strDir, "FileNumbering", strName))
    End Function

    Private ReadOnly m_cScene As IronCADStandIn.SceneDoc = New IronCADStandIn.StandInApp().NewScene()

    Private Function NewElement(strName As String, eType As interop.ICApiIronCAD.eZElementType) As interop.ICApiIronCAD.IZElement
        Return m_cScene.AddElement(Nothing, eType, strName)
    End Function

    Private Shared Function PartNumber(cElem As interop.ICApiIronCAD.IZElement) As String
        ' BOMPartNumber exists on both IZAssembly and IZPart, so the element is cast by its type;
        ' any type other than an assembly is cast to IZPart.
        Return If(cElem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY, CType(cElem, interop.ICApiIronCAD.IZAssembly).BOMPartNumber, CType(cElem, interop.ICApiIronCAD.IZPart).BOMPartNumber)
    End Function

    ' Project A / Parts, OK on a part and an assembly (and the empty slot the callers leave at the end).
    Private Sub NumberWithOk(aoElements As interop.ICApiIronCAD.IZElement(), Optional strCategory As String = "")
        ' The handler is armed before ApplyNumberingToElements, because that call blocks in the
        ' dialog's modal loop until OK closes it.
        WhenShown("dlgSetPartNumber", Sub(f)
                                          Ctl(Of ComboBox)(f, "ComboProject").SelectedIndex = 0
                                          Ctl(Of ComboBox)(f, "ComboSerial").SelectedIndex = 0
                                          ' The category is set only when one is given; otherwise
                                          ' the combo keeps whatever the dialog selected.
                                          If strCategory <> "" Then Ctl(Of ComboBox)(f, "ComboCategory").SelectedItem = strCategory
                                          Ctl(Of Button)(f, "btnOk").PerformClick()
                                      End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(aoElements)
    End Sub

    <Fact>
    Public Sub NumberTwoSelectedParts()
        Dim cPart = NewElement("Bracket", interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART)
        Dim cAssy = NewElement("Frame", interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY)
        ' The trailing Nothing is the empty slot the callers leave; the part and the assembly get
        ' consecutive numbers in array order.
        NumberWithOk({cPart, cAssy, Nothing}, "Mechanical")
        ' Starting from the copied counter, the part gets 1001-0041 and the assembly 1001-0042, so
        ' SerialsCount.dat ends at 43, one past the last number given.
        Assert.Equal("1001-0041", PartNumber(cPart))
        Assert.Equal("1001-0042", PartNumber(cAssy))
        Assert.Equal("Mechanical", cPart.CustomPropMgr(True).GetValueByName("Category"))
        Assert.Contains("Project A" & vbTab & "Parts" & vbTab & "43", NumberingFile("SerialsCount.dat"))
        ' Each log line carries the number, the element's name and its kind.
        Assert.Contains(vbTab & "1001-0042" & vbTab & "Frame" & vbTab & "Assembly", NumberingFile("NumberingLog.dat"))
    End Sub

    <Fact>
    Public Sub PreviewShowsTheNextNumber()
        Dim strPreview As String = ""
        WhenShown("dlgSetPartNumber", Sub(f)
                                          ' Index 1 picks the second project and serial. The
                                          ' preview shows the number the next OK would give, and
                                          ' none is given because the dialog is closed, not
                                          ' confirmed.
                                          Ctl(Of ComboBox)(f, "ComboProject").SelectedIndex = 1
                                          Ctl(Of ComboBox)(f, "ComboSerial").SelectedIndex = 1
                                          strPreview = Ctl(Of TextBox)(f, "txtFileNumber").Text
                                          f.Close()
                                      End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements({NewElement("Bracket", interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART)})
        Assert.Equal("2002-A001", strPreview)
    End Sub

    <Fact>
    Public Sub NumberWithNoElementConsumesOneNumber()
        ' With no element, OK still takes one number: the counter goes from 41 to 42 and the log
        ' records 1001-0041 with NumberingApp.
        NumberWithOk(Nothing)
        Assert.Contains("Project A" & vbTab & "Parts" & vbTab & "42", NumberingFile("SerialsCount.dat"))
        Assert.Contains(vbTab & "1001-0041" & vbTab & "NumberingApp", NumberingFile("NumberingLog.dat"))
    End Sub

    <Fact>
    Public Sub ReservedRangeIsSkipped()
        Dim cPart = NewElement("Bracket", interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART)
        Dim strPreview As String = ""
        WhenShown("dlgSetPartNumber", Sub(f)
                                          ' The nested handler is armed before the button that
                                          ' opens the reserve dialog modally, so it fires inside
                                          ' that second loop. Reserving up to 45 makes 46 the next
                                          ' free number.
                                          WhenShown("dlgReserveNumbers", Sub(r)
                                                                             Ctl(Of TextBox)(r, "txtEnd").Text = "45"
                                                                             Ctl(Of Button)(r, "btnOk").PerformClick()
                                                                         End Sub)
                                          Ctl(Of Button)(f, "btnReserveNumbers").PerformClick()
                                          strPreview = Ctl(Of TextBox)(f, "txtFileNumber").Text
                                          Ctl(Of Button)(f, "btnOk").PerformClick()
                                      End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements({cPart})
        Assert.Equal("1001-0046", strPreview)
        Assert.Equal("1001-0046", PartNumber(cPart))
        ' The reserved numbers are logged as Reserved, 1001-0045 among them.
        Assert.Contains(vbTab & "1001-0045" & vbTab & "Reserved", NumberingFile("NumberingLog.dat"))
    End Sub

    <Fact>
    Public Sub SetNumberMovesTheCounter()
        Dim strPreview As String = ""
        WhenShown("dlgSetPartNumber", Sub(f)
                                          ' The set-number dialog moves the counter to 100. The
                                          ' preview then shows 1001-0100, and SerialsCount.dat
                                          ' holds 100 even though the main dialog is only closed.
                                          WhenShown("dlgSetNumber", Sub(d)
                                                                        Ctl(Of TextBox)(d, "txtNumber").Text = "100"
                                                                        Ctl(Of Button)(d, "btnOk").PerformClick()
                                                                    End Sub)
                                          Ctl(Of Button)(f, "btnSetNewValue").PerformClick()
                                          strPreview = Ctl(Of TextBox)(f, "txtFileNumber").Text
                                          f.Close()
                                      End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(Nothing)
        Assert.Equal("1001-0100", strPreview)
        Assert.Contains("Project A" & vbTab & "Parts" & vbTab & "100", NumberingFile("SerialsCount.dat"))
    End Sub

    <Fact>
    Public Sub ConfigureProjectsAndSerials()
        Dim iProjects As Integer
        WhenShown("dlgSetPartNumber", Sub(f)
                                          WhenShown("dlgNumberingInformations", Sub(d)
                                                                                    Dim cGrid = Ctl(Of DataGridView)(d, "gridProject")
                                                                                    ' Row 2 is the third row, after the data's two
                                                                                    ' projects, so filling it adds Project C with 3003.
                                                                                    ' Once the configuration dialog closes, the project
                                                                                    ' combo lists 3 entries.
                                                                                    cGrid.Rows(2).Cells(0).Value = "Project C"
                                                                                    cGrid.Rows(2).Cells(1).Value = "3003"
                                                                                    Ctl(Of Button)(d, "btnOk").PerformClick()
                                                                                End Sub)
                                          Ctl(Of Button)(f, "btnSetNumbering").PerformClick()
                                          iProjects = Ctl(Of ComboBox)(f, "ComboProject").Items.Count
                                          f.Close()
                                      End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements(Nothing)
        Assert.Equal(3, iProjects)
        Assert.Contains("Project C" & vbTab & "3003", NumberingFile("Project.dat"))
        ' Serials.dat is rewritten as well and still holds the Parts serial line.
        Assert.Contains("Parts" & vbTab & "1" & vbTab & "4" & vbTab & "0" & vbTab & "-", NumberingFile("Serials.dat"))
    End Sub

    <Fact>
    Public Sub EditCategories()
        Dim cPart = NewElement("Bracket", interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART)
        WhenShown("dlgSetPartNumber", Sub(f)
                                          WhenShown("dlgCategories", Sub(d)
                                                                         ' Categories are entered one per line. Once this
                                                                         ' dialog closes, the combo offers Painted, and OK
                                                                         ' stores it as the part's Category custom property.
                                                                         Ctl(Of TextBox)(d, "txtCategories").Text = "Welded" & vbCrLf & "Painted"
                                                                         Ctl(Of Button)(d, "btnOk").PerformClick()
                                                                     End Sub)
                                          Ctl(Of Button)(f, "btnSetCategory").PerformClick()
                                          Ctl(Of ComboBox)(f, "ComboCategory").SelectedItem = "Painted"
                                          Ctl(Of Button)(f, "btnOk").PerformClick()
                                      End Sub)
        TalreNia.TalreNia.ApplyNumberingToElements({cPart})
        Assert.Equal("Painted", cPart.CustomPropMgr(True).GetValueByName("Category"))
    End Sub
End Class
