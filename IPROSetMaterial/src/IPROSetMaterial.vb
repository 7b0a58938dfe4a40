Imports interop.ICApiIronCAD
Imports IPROUserInput
Imports Microsoft.Win32

''' <summary>
''' Gives the selected parts (and the parts inside selected assemblies) a material from the material files
''' in MaterialDir (*.dat, lines name|density|texture, density in g/cm3): its name and its density.
''' </summary>
Public Class SetMaterial

    Public Sub ApplyMaterialToSelection(ByVal ZElems As IZArray)
        Dim strFolder As String = ""
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT")
            If key IsNot Nothing Then strFolder = CStr(key.GetValue("MaterialDir", ""))
        End Using
        If Not IO.Directory.Exists(strFolder) Then Exit Sub

        ' "Steel | 7,85 | steel.bmp" in Metals.dat is offered as "Metals: Steel" with density 7.85, as 010 reads them.
        Dim densities As New Dictionary(Of String, Double)
        For Each strFile As String In IO.Directory.GetFiles(strFolder, "*.dat").OrderBy(Function(f) f)
            For Each strLine As String In IO.File.ReadAllLines(strFile, System.Text.Encoding.Default)
                Dim fields As String() = strLine.Replace(vbTab, "").Split("|"c)
                If strLine.StartsWith("#") OrElse fields.Length < 3 Then Continue For
                densities(IO.Path.GetFileNameWithoutExtension(strFile) & ": " & fields(0).Trim()) = Val(fields(1).Trim().Replace(",", "."))
            Next
        Next
        Dim chosen As List(Of String) = ChooseItems("Material", densities.Keys)
        If chosen Is Nothing OrElse chosen.Count = 0 Then Exit Sub

        Dim iCount As Integer
        ZElems.Count(iCount)
        For i As Integer = 0 To iCount - 1
            Dim elem As Object = Nothing
            ZElems.Get(i, elem)
            SetMaterialInParts(CType(elem, IZElement), chosen(0).Substring(chosen(0).IndexOf(": ") + 2), densities(chosen(0)))
        Next
    End Sub

    Private Sub SetMaterialInParts(ByVal elem As IZElement, ByVal strMaterial As String, ByVal dblDensity As Double)
        Select Case elem.Type
            Case eZElementType.Z_ELEMENT_PART, eZElementType.Z_ELEMENT_SHEETMETAL_PART, eZElementType.Z_ELEMENT_FACET_PART
                Dim prop As IZPartProperty = CType(elem, IZPartProperty)
                prop.MassDensity = dblDensity * 1000 ' the host expects kg/m3
                prop.SetMaterialName(strMaterial, False)
            Case eZElementType.Z_ELEMENT_ASSEMBLY
                Dim child As IZElement = elem.GetFirstChild()
                While child IsNot Nothing
                    SetMaterialInParts(child, strMaterial, dblDensity)
                    child = elem.GetNextChild()
                End While
        End Select
    End Sub

End Class
