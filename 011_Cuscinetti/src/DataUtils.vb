Imports ICAOCommon
Imports IPROMain.TableFiles

''' <summary>
''' Readers of the bearing tables (written after 019's and 023's DataUtils, only what 011 calls). Lines
''' that start with "#" are comments; a missing file gives an empty list, False, "" or millimetres.
''' Data rows: code | bore | outside diameter | thickness | dynamic load | static load | grease speed |
''' oil speed | rolling elements | part-number data (last column).
''' </summary>
Module DataUtils

    ' The norms, the materials' codes and descriptions are read by IPROMain.TableFiles.
    Public Function populateComboNorme(cCombo As ComboBox) As Boolean
        Return IPROMain.TableFiles.populateComboNorme(cCombo, "Software\\Prirevo\\IronPROXT\\Bearings\\", "UNI")
    End Function

    ''' <summary>
    ''' The normatives of section [family,type]: lines "data file|name|description|material file".
    ''' </summary>
    Public Function populateComboNormative(strPathFileINI As String, iIDFamily As Integer, iIDComp As Integer, cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        Dim bInSection As Boolean = False
        For Each strLine As String In ReadLines(strPathFileINI)
            strLine = strLine.Trim()
            If strLine.StartsWith("[") Then
                bInSection = strLine.StartsWith("[" & iIDFamily & "," & iIDComp & "]")
            ElseIf bInSection Then
                Dim values As String() = strLine.Split("|"c)
                If values.Length = 4 Then
                    cCombo.Items.Add(New NormativeData(values(1), values(0), values(2), values(3)))
                    populateComboNormative = True
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' The row of IPRO_BOM.INI for the normative file, family (-1: any) and type:
    ''' "ini file;family;type;part-number template;description template[;custom file]".
    ''' </summary>
    Private Function GetBOMRow(strPathINIFile As String, strINIFile As String, iIDFamily As Integer, iIDComp As Integer) As String()
        For Each strLine As String In ReadLines(strPathINIFile & "IPRO_BOM.INI")
            Dim values As String() = strLine.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            If values.Length > 4 AndAlso values(0).Trim().ToUpper = strINIFile.ToUpper AndAlso (iIDFamily < 0 OrElse Val(values(1)) = iIDFamily) AndAlso Val(values(2)) = iIDComp Then
                Return values
            End If
        Next
        Return Nothing
    End Function

    Public Function GetPartNumberAndDescription(strPathINIFile As String, strINIFile As String, iIDFamily As Integer, iIDComp As Integer, ByRef strPN As String, ByRef strDescr As String) As Boolean
        Dim values As String() = GetBOMRow(strPathINIFile, strINIFile, iIDFamily, iIDComp)
        If values Is Nothing Then Return False
        strPN = values(3).Trim()
        strDescr = values(4).Trim()
        Return True
    End Function

    ''' <summary>
    ''' Fills tCustoms from iStartIndex with the "title=value" lines of the custom file named by the first
    ''' BOM row of the type (the callers name no family).
    ''' </summary>
    Public Function GetCustomDefined(strPathINIFile As String, strINIFile As String, iIDComp As Integer, tCustoms() As tCustomData, iStartIndex As Integer) As Boolean
        Dim values As String() = GetBOMRow(strPathINIFile, strINIFile, -1, iIDComp)
        If values Is Nothing OrElse values.Length < 6 Then Return False
        For Each strLine As String In ReadLines(strPathINIFile & values(5).Trim())
            Dim pair As String() = strLine.Split(New Char() {"="c}, StringSplitOptions.RemoveEmptyEntries)
            If pair.Length > 1 AndAlso iStartIndex < tCustoms.Length Then
                tCustoms(iStartIndex).strTitle = pair(0).Trim()
                tCustoms(iStartIndex).strValue = pair(1).Trim()
                iStartIndex += 1
                GetCustomDefined = True
            End If
        Next
    End Function

    Public Function GetMaterialInfo(strPathMatFile As String, strMaterial As String, ByRef strPN As String, ByRef strDescr As String) As Boolean
        Return IPROMain.TableFiles.GetMaterialInfo(strPathMatFile, strMaterial, strPN, strDescr)
    End Function

    ''' <summary>
    ''' The bores (column 1); rows are grouped by bore.
    ''' </summary>
    Public Function populateComboShaftDiameter(strFileData As String, cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        Return FillDistinct(DataRows(strFileData), 1, cCombo)
    End Function

    ''' <summary>
    ''' The outside diameters (column 2) of the rows with bore strShaftDiam.
    ''' </summary>
    Public Function populateComboTorusDiameter(strFileData As String, strShaftDiam As String, cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        Return FillDistinct(DataRows(strFileData).Where(Function(v) v.Length > 2 AndAlso v(1).Trim() = strShaftDiam), 2, cCombo)
    End Function

    ''' <summary>
    ''' The code of the row with both diameters; iIdx picks among equal rows (the last one when fewer).
    ''' </summary>
    Public Function FindCodeUsingDiameters(strFileData As String, strShaftDiam As String, strTorusDiam As String, iIdx As Integer) As String
        Dim lstCodes As List(Of String) = DataRows(strFileData).Where(Function(v) v.Length > 2 AndAlso v(1).Trim() = strShaftDiam AndAlso v(2).Trim() = strTorusDiam).Select(Function(v) v(0).Trim()).ToList()
        If lstCodes.Count = 0 Then Return ""
        Return lstCodes(Math.Max(0, Math.Min(iIdx, lstCodes.Count - 1)))
    End Function

    ' The shaft diameter, the row of a code and the table's unit are read by IPROMain.TableFiles.
    Public Function FindShaftDiameter(strFileData As String, dDiam As Double, bEqual As Boolean) As String
        Return IPROMain.TableFiles.FindShaftDiameter(strFileData, dDiam, bEqual)
    End Function

    Public Function GetComponentData(strPathFile As String, strCode As String, ByRef iUnit As UnitUtils.ICUnit, ByRef strValues() As String) As Boolean
        Return IPROMain.TableFiles.GetComponentData(strPathFile, strCode, iUnit, strValues)
    End Function

    Public Function GetUnitOfMeasure(strPathFile As String) As UnitUtils.ICUnit
        Return IPROMain.TableFiles.GetUnitOfMeasure(strPathFile)
    End Function

    ''' <summary>
    ''' The loads and speeds (columns 4 to 7) of the row of strCode into column 2 of the tech grid's four rows;
    ''' empty cells when the row is not found.
    ''' </summary>
    Public Sub PopulateGridTech(strFileData As String, strCode As String, cGrid As DataGridView)
        Dim values As String() = DataRows(strFileData).FirstOrDefault(Function(v) v(0).Trim() = strCode)
        For i As Integer = 0 To 3
            cGrid.Rows(i).Cells(2).Value = If(values IsNot Nothing AndAlso values.Length > 4 + i, values(4 + i).Trim(), "")
        Next
    End Sub

    ''' <summary>
    ''' The custom property titles: first tab-separated field of PrefsDir\Customs\Titles.dat.
    ''' </summary>
    Public Function populateGridComboWithCustomNames(cCombo As ComboBox) As Boolean
        cCombo.Items.Clear()
        Dim strFolder As String = Utils.GetPrefsFolder()
        If Not strFolder.EndsWith("\") Then strFolder &= "\"
        Dim strFile As String = strFolder & "Customs\Titles.dat"
        If Not My.Computer.FileSystem.FileExists(strFile) Then Return False
        For Each strLine As String In System.IO.File.ReadAllLines(strFile, System.Text.Encoding.Default)
            If Not strLine.StartsWith("#") Then cCombo.Items.Add(strLine.Split(CChar(vbTab))(0).Trim())
        Next
        Return True
    End Function

End Module
