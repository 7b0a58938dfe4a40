Imports interop.ICApiIronCAD
Imports IPROUserInput

''' <summary>
''' Lists the rows of the PROActive parts in the active scene (the IPROActivePart attribute set 010 writes)
''' and applies the row the user picks to its part: Parameter columns set the part's parameters, the other
''' columns its custom properties.
''' </summary>
Public Class IPROActiveManager

    Private ReadOnly m_Rows As New Dictionary(Of String, KeyValuePair(Of IZElement, String))

    Public Sub StartApplication(ByVal objApp As IZBaseApp)
        Dim scene As IZSceneDoc = TryCast(objApp.ActiveDoc, IZSceneDoc)
        If scene Is Nothing Then Exit Sub
        CollectRows(scene.GetTopElement())
        Dim chosen As List(Of String) = ChooseItems("PROActive parts", m_Rows.Keys)
        If chosen Is Nothing OrElse chosen.Count = 0 Then Exit Sub
        ApplyRow(m_Rows(chosen(0)).Key, m_Rows(chosen(0)).Value)
    End Sub

    Private Sub CollectRows(ByVal elem As IZElement)
        Dim atSet As IZAttributeSet = elem.AttributeMgr.GetAttributeSet("IPROActivePart")
        If atSet IsNot Nothing AndAlso atSet.ByName("IRows") IsNot Nothing Then
            Dim rows As IZAttributeSet = atSet.ByName("IRows").AttributeSet
            For i As Integer = 1 To rows.Count
                m_Rows(elem.Name & " - " & rows.Item(i).AttributeName & ": " & CStr(rows.Item(i).AttributeValue)) = New KeyValuePair(Of IZElement, String)(elem, CStr(rows.Item(i).AttributeValue))
            Next
        End If
        Dim child As IZElement = elem.GetFirstChild()
        While child IsNot Nothing
            CollectRows(child)
            child = elem.GetNextChild()
        End While
    End Sub

    ''' <summary>ColData holds "name;key;typology;|" per column; the row's n-th "|" field belongs to the n-th column.</summary>
    Private Sub ApplyRow(ByVal elem As IZElement, ByVal strRow As String)
        Dim columns As String() = CStr(elem.AttributeMgr.GetAttributeSet("IPROActivePart").ByName("IColumns").AttributeSet.ByName("ColData").AttributeValue).Split("|"c)
        Dim values As String() = strRow.Split("|"c)
        For i As Integer = 0 To Math.Min(columns.Length, values.Length) - 2
            Dim col As String() = columns(i).Split(";"c)
            If values(i) = "" Then Continue For
            If col(2) = "Parameter" Then
                ' "_@12.5", "[10;20]" and "<5;50>" give their first value, as 010 applies them.
                Dim strValue As String = values(i).TrimStart("_"c, "@"c, "["c, "<"c).Split(";"c)(0)
                Dim param As IZParameter = CType(elem, IZSceneElement).ParameterMgr.GetParameterByName(col(0))
                If param IsNot Nothing AndAlso strValue <> "" Then param.Value = Val(strValue)
            Else
                elem.CustomPropMgr(True).AddCustomProp(col(0), values(i), True)
            End If
        Next
    End Sub

End Class
