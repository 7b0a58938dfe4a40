Imports System.Windows.Forms
Imports ICAOCommon

''' <summary>
''' The parts' "|"-separated table files (bearings, O-rings), their norms and materials: lines that start with "#"
''' are comments, tags such as &lt;UNIT&gt; name the unit of the rows below them; a missing file reads as empty.
''' The code is in column 0.
''' </summary>
Public Module TableFiles

    ''' <summary>
    ''' The lines of a text file that are not comments, tabs removed; none when the file is missing.
    ''' </summary>
    Public Function ReadLines(strFile As String) As List(Of String)
        Dim lstLines As New List(Of String)
        If System.IO.File.Exists(strFile) Then
            For Each strLine As String In System.IO.File.ReadAllLines(strFile, System.Text.Encoding.Default)
                If Not strLine.StartsWith("#") Then lstLines.Add(strLine.Replace(vbTab, ""))
            Next
        End If
        Return lstLines
    End Function

    ''' <summary>
    ''' The data rows of a table split at "|": lines that are not empty and not tags such as &lt;UNIT&gt;.
    ''' </summary>
    Public Function DataRows(strFile As String) As List(Of String())
        Return ReadLines(strFile).Where(Function(l) l.Trim() <> "" AndAlso Not l.StartsWith("<")).Select(Function(l) l.Split("|"c)).ToList()
    End Function

    Public Function FillDistinct(lstRows As IEnumerable(Of String()), iColumn As Integer, cCombo As ComboBox) As Boolean
        Dim strPrev As String = Nothing
        For Each values As String() In lstRows
            If values.Length > iColumn AndAlso values(iColumn).Trim() <> "" AndAlso values(iColumn).Trim() <> strPrev Then
                strPrev = values(iColumn).Trim()
                cCombo.Items.Add(strPrev)
                FillDistinct = True
            End If
        Next
    End Function

    ''' <summary>
    ''' bEqual: the shaft diameter equal to dDiam (2 decimals); else the largest not above dDiam
    ''' (rows in ascending order). "" when none.
    ''' </summary>
    Public Function FindShaftDiameter(strFileData As String, dDiam As Double, bEqual As Boolean) As String
        Dim strFound As String = ""
        For Each values As String() In DataRows(strFileData)
            If values.Length < 2 Then Continue For
            If bEqual Then
                If Val(values(1)) = Math.Round(dDiam, 2) Then Return values(1).Trim()
            ElseIf Val(values(1)) <= dDiam Then
                strFound = values(1).Trim()
            Else
                Exit For
            End If
        Next
        Return strFound
    End Function

    Private Function ParseUnit(strLine As String, iDefault As UnitUtils.ICUnit) As UnitUtils.ICUnit
        Select Case strLine.Replace("<UNIT>", "").Trim()
            Case "INCHES" : Return UnitUtils.ICUnit.UNIT_INCHES
            Case "MILLIMETERS", "MM" : Return UnitUtils.ICUnit.UNIT_MILLIMETERS
            Case "FEET" : Return UnitUtils.ICUnit.UNIT_FEET
        End Select
        Return iDefault
    End Function

    ''' <summary>
    ''' The row whose code is strCode (whole split row, code at 0) and the unit of the &lt;UNIT&gt; lines above it.
    ''' </summary>
    Public Function GetComponentData(strPathFile As String, strCode As String, ByRef iUnit As UnitUtils.ICUnit, ByRef strValues() As String) As Boolean
        iUnit = UnitUtils.ICUnit.UNIT_MILLIMETERS
        For Each strLine As String In ReadLines(strPathFile)
            If strLine.StartsWith("<UNIT>") Then
                iUnit = ParseUnit(strLine, iUnit)
            ElseIf strLine.Split("|"c)(0).Trim() = strCode Then
                strValues = strLine.Split("|"c)
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetUnitOfMeasure(strPathFile As String) As UnitUtils.ICUnit
        For Each strLine As String In ReadLines(strPathFile)
            If strLine.StartsWith("<UNIT>") Then Return ParseUnit(strLine, UnitUtils.ICUnit.UNIT_MILLIMETERS)
        Next
        Return UnitUtils.ICUnit.UNIT_MILLIMETERS
    End Function

    ''' <summary>
    ''' The norms: values "Norme#0", "Norme#1" ... of the user's key strKey up to the first gap, or strDefault without the key.
    ''' </summary>
    Public Function populateComboNorme(cCombo As ComboBox, strKey As String, strDefault As String) As Boolean
        cCombo.Items.Clear()
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(strKey)
            If regKey Is Nothing Then
                cCombo.Items.Add(strDefault)
            Else
                Dim idx As Integer = 0
                While CStr(regKey.GetValue("Norme#" & idx)) <> ""
                    cCombo.Items.Add(regKey.GetValue("Norme#" & idx))
                    idx += 1
                End While
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The code and description of a material: lines "material;code;description".
    ''' </summary>
    Public Function GetMaterialInfo(strPathMatFile As String, strMaterial As String, ByRef strPN As String, ByRef strDescr As String) As Boolean
        For Each strLine As String In ReadLines(strPathMatFile)
            Dim values As String() = strLine.Split(";"c)
            If values.Length = 3 AndAlso values(0) = strMaterial Then
                strPN = values(1).Trim()
                strDescr = values(2).Trim()
                Return True
            End If
        Next
        Return False
    End Function

End Module
