' Reads value lists from a Dimensions.dat file in the folder returned by GetArchFolder. Each
' section there is a bracketed header made of a type name and a unit suffix, followed by one line
' of semicolon-separated values. populateComboDimension fills a ComboBox with the non-blank values
' for a type and unit, and GetFirstWallTh returns the first Wall_Th value for a unit as a number.
' Both read only the line after the first matching header.
Imports WW.Cad.Model

Module DataUtils

    Public Sub populateComboDimension(ByVal cCombo As ComboBox, ByVal strType As String, ByVal iUnit As DrawingUnits)
        Dim cFolder As String = GetArchFolder()
        Dim cFile As String = cFolder & "Dimensions.dat"
        Dim cReader As System.IO.StreamReader = Nothing
        Dim v() As String
        Dim i As Integer
        Dim x As DrawingUnits
        ' Items are cleared before the unit check, so an unsupported unit or a missing section
        ' leaves the combo empty.
        cCombo.Items.Clear()
        Dim strA As String = ""
        ' For example, strType "Wall" with Millimeters builds "[Wall: mm]", and the closing
        ' bracket stops "[Wall: m]" from matching it.
        Select Case iUnit
            Case DrawingUnits.Centimeters
                strA = ": cm"
            Case DrawingUnits.Meters
                strA = ": m"
            Case DrawingUnits.Millimeters
                strA = ": mm"
            Case DrawingUnits.Feet
                strA = ": ft"
            Case DrawingUnits.Inches
                strA = ": in"
            Case DrawingUnits.Yards
                strA = ": yn"
            Case Else
                Exit Sub
        End Select
        Try
            Dim cLine As String
            cReader = New System.IO.StreamReader(cFile, System.Text.Encoding.Default)
            Do
                cLine = cReader.ReadLine()
                If Not cLine Is Nothing Then
                    ' StartsWith allows other text after the header, and Exit Do below stops after
                    ' the first match.
                    If cLine.StartsWith("[" & strType & strA & "]") Then
                        cLine = cReader.ReadLine()
                        If Not cLine Is Nothing Then
                            v = cLine.Split(";"c)
                            For i = 0 To v.Length - 1
                                If v(i) = "" Then Continue For
                                If v(i).Trim() = "" Then Continue For
                                cCombo.Items.Add(v(i).Trim())
                            Next
                            Exit Do
                        End If
                    End If
                End If
            Loop While cLine IsNot Nothing
            cReader.Close()
            ' If no item was added, setting index 0 raises an exception, and the Catch absorbs it
            ' along with file errors.
            cCombo.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetFirstWallTh(ByVal iUnit As DrawingUnits) As Double
        Dim cFolder As String = GetArchFolder()
        Dim cFile As String = cFolder & "Dimensions.dat"
        Dim cReader As System.IO.StreamReader = Nothing
        Dim v() As String
        Dim i As Integer
        Dim x As DrawingUnits
        Dim dRes As Double = 0
        Dim strA As String = ""
        Select Case iUnit
            Case DrawingUnits.Centimeters
                strA = ": cm"
            Case DrawingUnits.Meters
                strA = ": m"
            Case DrawingUnits.Millimeters
                strA = ": mm"
            Case DrawingUnits.Feet
                strA = ": ft"
            Case DrawingUnits.Inches
                strA = ": in"
            Case DrawingUnits.Yards
                strA = ": yn"
            Case Else
                Return dRes
        End Select
        Try
            Dim cLine As String
            cReader = New System.IO.StreamReader(cFile, System.Text.Encoding.Default)
            Do
                cLine = cReader.ReadLine()
                If Not cLine Is Nothing Then
                    If cLine.StartsWith("[Wall_Th" & strA & "]") Then
                        cLine = cReader.ReadLine()
                        If Not cLine Is Nothing Then
                            v = cLine.Split(";"c)
                            For i = 0 To v.Length - 1
                                If v(i) = "" Then Continue For
                                If v(i).Trim() = "" Then Continue For
                                ' Val reads the leading numeric part, so a line "; 250; 300" skips
                                ' the empty first entry and gives 250. Non-numeric text gives 0.
                                dRes = Val(v(i).Trim())
                                Exit For
                            Next
                            Exit Do
                        End If
                    End If
                End If
            Loop While cLine IsNot Nothing
            cReader.Close()
        Catch ex As Exception
        End Try
        ' Stays 0 when the unit, file, header or a non-blank value is missing, or on any
        ' exception.
        Return dRes
    End Function

End Module
