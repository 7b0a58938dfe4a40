Imports interop.ICApiIronCAD
Imports IPROUserInput
Imports System.Text.RegularExpressions

''' <summary>
''' Adds a code generator to the selected parts/assemblies: the user gives a template such as "SCR-{D}x{L}";
''' each element keeps it (attribute set IPROCodeGen) and gets its BOM part number from it, {Name} being the
''' element's name and {X} its parameter X.
''' </summary>
Public Class IPROCodeGen

    Public Sub StartAddEDOCodeGen(ByVal objApp As IZBaseApp)
        Dim scene As IZSceneDoc = TryCast(objApp.ActiveDoc, IZSceneDoc)
        If scene Is Nothing Then Exit Sub
        Dim elems As IZArray = scene.SelectionMgr.GetSelectedElementsZArray()
        Dim iCount As Integer
        elems.Count(iCount)
        If iCount = 0 Then Exit Sub

        Dim first As Object = Nothing
        elems.Get(0, first)
        Dim rows As List(Of String()) = EditTable("Code template", {"Template"}, {New String() {GetTemplate(CType(first, IZElement))}})
        If rows Is Nothing OrElse rows.Count = 0 Then Exit Sub

        For i As Integer = 0 To iCount - 1
            Dim elem As IZElement = Nothing
            elems.Get(i, elem)
            Dim atSet As IZAttributeSet = elem.AttributeMgr.GetAttributeSet("IPROCodeGen")
            If atSet Is Nothing Then atSet = elem.AttributeMgr.CreateAttributeSet("IPROCodeGen")
            atSet.Add("Template", rows(0)(0), False)
            CObj(elem).BOMPartNumber = Regex.Replace(rows(0)(0), "\{(\w+)\}", Function(m) FieldValue(elem, m.Groups(1).Value))
        Next
    End Sub

    Private Function GetTemplate(ByVal elem As IZElement) As String
        Dim atSet As IZAttributeSet = elem.AttributeMgr.GetAttributeSet("IPROCodeGen")
        If atSet Is Nothing OrElse atSet.ByName("Template") Is Nothing Then Return "{Name}"
        Return CStr(atSet.ByName("Template").AttributeValue)
    End Function

    Private Function FieldValue(ByVal elem As IZElement, ByVal strField As String) As String
        If strField = "Name" Then Return elem.Name
        Dim param As IZParameter = CType(elem, IZSceneElement).ParameterMgr.GetParameterByName(strField)
        Return If(param Is Nothing, "", CStr(param.Value))
    End Function

End Class
