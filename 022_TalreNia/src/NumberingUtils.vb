Imports System.IO

''' <summary>
''' One entry of the project or serial combo boxes: the name shown and its number (the project
''' number put in front of the serial, or the serial's start value).
''' </summary>
Public Class ComboNumbering
    Public Name As String
    Public Number As String

    Public Sub New(strName As String, strNumber As String)
        Name = strName
        Number = strNumber
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' The serial counters: SerialsCount.dat holds, per project and serial, the next number to give.
''' A pair with no counter yet starts at the serial's start value from Serials.dat.
''' </summary>
Module NumberingUtils

    Public Function GetSerialNumberValue(strProjectName As String, strSerialName As String) As Integer
        Dim iCount As Integer = GetSerialNumberCount(strProjectName, strSerialName)
        If iCount < 0 Then iCount = GetSerialNumberStart(strSerialName)
        Return iCount
    End Function

    ''' <summary>Prefix, the number filled to the serial's length with its fill character, postfix.</summary>
    Public Function FormatSerial(strSerialName As String, iNumber As Integer) As String
        Dim iLength As Integer, strFill As String = "0", strPrefix As String = "", strPostfix As String = ""
        GetSerialNumberProp(strSerialName, iLength, strFill, strPrefix, strPostfix)
        If strFill = "" Then strFill = "0"
        Return strPrefix & iNumber.ToString.PadLeft(iLength, strFill.Chars(0)) & strPostfix
    End Function

    Public Function GetSerialNumberString(strProjectName As String, strSerialName As String) As String
        Return FormatSerial(strSerialName, GetSerialNumberValue(strProjectName, strSerialName))
    End Function

    ''' <summary>
    ''' Consumes one number of the pair: advances the counter and appends a line to the numbering
    ''' log (FileNumbering\NumberingLog.dat). oElement is the numbered IZElement, or a text
    ''' ("NumberingApp", the reserved mark) written as the element name.
    ''' </summary>
    Public Sub IncreaseFileNumbering(strProjectName As String, strSerialName As String, strPartNumber As String, oElement As Object)
        SetSerialNumberCount(strProjectName, strSerialName, GetSerialNumberValue(strProjectName, strSerialName) + 1)

        Dim strName As String = "", strType As String = "", strFile As String = "", strMaterial As String = "", strDescr As String = ""
        If TypeOf oElement Is interop.ICApiIronCAD.IZElement Then
            Dim cElem As interop.ICApiIronCAD.IZElement = oElement
            strName = cElem.Name
            If cElem.OwningDoc IsNot Nothing Then strFile = cElem.OwningDoc.Name
            If cElem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                strType = My.Resources.SN_TABLE_ASSEMBLY
                strDescr = CType(cElem, interop.ICApiIronCAD.IZAssembly).BOMDescription
            Else
                strType = My.Resources.SN_TABLE_PART
                strDescr = CType(cElem, interop.ICApiIronCAD.IZPart).BOMDescription
                If TypeOf cElem Is interop.ICApiIronCAD.IZPartProperty Then
                    Dim bOnlyThis As Boolean
                    CType(cElem, interop.ICApiIronCAD.IZPartProperty).GetMaterialName(strMaterial, bOnlyThis)
                End If
            End If
        Else
            strName = CStr(oElement)
        End If

        Dim strFilename As String = GetNumberingFolder() + "\FileNumbering\NumberingLog.dat"
        Dim bNew As Boolean = Not File.Exists(strFilename)
        Using objWriter As New StreamWriter(strFilename, True, System.Text.Encoding.Default)
            If bNew Then
                objWriter.WriteLine("#" & String.Join(vbTab, My.Resources.SN_TABLE_DATE, My.Resources.SN_TABLE_USER, My.Resources.SN_TABLE_PROJECT, _
                    My.Resources.SN_TABLE_PN, My.Resources.SN_TABLE_ELEMENTNAME, My.Resources.SN_TABLE_ELEMENTTYPE, _
                    My.Resources.SN_TABLE_FILENAME, My.Resources.SN_TABLE_MATERIAL, My.Resources.SN_TABLE_DESCRIPTION))
            End If
            objWriter.WriteLine(String.Join(vbTab, Now.ToString("yyyy-MM-dd HH:mm:ss"), Environment.UserName, strProjectName, _
                strPartNumber, strName, strType, strFile, strMaterial, strDescr))
        End Using
    End Sub

    ''' <summary>
    ''' Fills the combo pair from the files and selects the dialog's last saved selection.
    ''' </summary>
    Friend Sub PopulateNumberingCombos(cProject As ComboBox, cSerial As ComboBox)
        populateProjectNumberingCombo(cProject)
        populateSerialsNumberingCombo(cSerial)
        Dim iIndex As Integer = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "ProjectIndex", 0))
        If cProject.Items.Count > 0 Then cProject.SelectedIndex = If(iIndex < cProject.Items.Count, iIndex, 0)
        iIndex = Val(GetSetting("IronPROXT-TalreNia", "Dialog", "SerialIndex", 0))
        If cSerial.Items.Count > 0 Then cSerial.SelectedIndex = If(iIndex < cSerial.Items.Count, iIndex, 0)
    End Sub

    ''' <summary>A label and a control side by side on one row of a code-built dialog.</summary>
    Friend Sub AddRow(cForm As Form, strLabel As String, cCtrl As Control, iRow As Integer)
        cForm.Controls.Add(New Label With {.Text = strLabel, .Location = New Point(10, 14 + iRow * 30), .AutoSize = True})
        cCtrl.Location = New Point(130, 10 + iRow * 30)
        cCtrl.Width = 160
        cForm.Controls.Add(cCtrl)
    End Sub

    ''' <summary>OK and Cancel under the given row; OK closes the dialog with DialogResult.OK.</summary>
    Friend Function AddOkCancel(cForm As Form, iRow As Integer) As Button
        Dim btnOk As New Button With {.Name = "btnOk", .Text = "OK", .Location = New Point(130, 10 + iRow * 30)}
        Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(215, 10 + iRow * 30)}
        cForm.Controls.Add(btnOk)
        cForm.Controls.Add(btnCancel)
        cForm.CancelButton = btnCancel
        cForm.ClientSize = New Size(300, 45 + iRow * 30)
        cForm.FormBorderStyle = FormBorderStyle.FixedDialog
        cForm.StartPosition = FormStartPosition.CenterScreen
        cForm.MaximizeBox = False
        cForm.MinimizeBox = False
        Return btnOk
    End Function

    Private Function NewGrid(strName As String, iTop As Integer, ParamArray astrHeaders() As String) As DataGridView
        Dim cGrid As New DataGridView With {.Name = strName, .Location = New Point(10, iTop), .Size = New Size(620, 150), .AllowUserToAddRows = False}
        For Each strHeader As String In astrHeaders
            cGrid.Columns.Add(strHeader, strHeader)
        Next
        ' The readers write row 0 before adding rows, and the row after the data takes a new entry.
        cGrid.Rows.Add(1)
        Return cGrid
    End Function

    ''' <summary>
    ''' Edits the projects (Project.dat) and the serials (Serials.dat) in two grids; OK saves both.
    ''' </summary>
    Public Sub SetNumberingInformations()
        Dim dlg As New Form With {.Name = "dlgNumberingInformations", .Text = "Numbering"}
        Dim gridProject As DataGridView = NewGrid("gridProject", 10, My.Resources.SN_PROJECTNAME, My.Resources.SN_PROJECTNUMBER)
        Dim gridSerials As DataGridView = NewGrid("gridSerials", 170, My.Resources.SN_SERIALSNAME, My.Resources.SN_SERIALSSTART, _
            My.Resources.SN_SERIALSLENGTH, My.Resources.SN_SERIALSFILLCHAR, My.Resources.SN_SERIAL_PREFIX, My.Resources.SN_SERIAL_POSTFIX)
        dlg.Controls.Add(gridProject)
        dlg.Controls.Add(gridSerials)
        AddOkCancel(dlg, 11).DialogResult = DialogResult.OK
        dlg.ClientSize = New Size(640, 380)
        populateProjectNumberingGrid(gridProject)
        populateSerialsNumberingGrid(gridSerials)
        If dlg.ShowDialog() = DialogResult.OK Then
            SaveProjectData(gridProject)
            SaveSerialsData(gridSerials)
        End If
        dlg.Dispose()
    End Sub

End Module
