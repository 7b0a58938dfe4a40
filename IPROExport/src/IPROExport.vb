Imports interop.ICApiIronCAD
Imports IPROUserInput

''' <summary>Exports the active scene's top element to the 3D format the picked file's type names (the formats of 001's EXPORT3D).</summary>
Public Class IPROExport

    Private Shared ReadOnly Formats As New Dictionary(Of String, eZModelType)(StringComparer.OrdinalIgnoreCase) From {
        {".stl", eZModelType.Z_MODEL_STEREOLITHOGRAPHY}, {".wrl", eZModelType.Z_MODEL_VRML},
        {".obj", eZModelType.Z_MODEL_WAVEFRONG_OBJ}, {".pdf", eZModelType.Z_MODEL_3DPDF}, {".CATProduct", eZModelType.Z_MODEL_CATPRODUCT}}

    Public Sub StartExportManager(ByVal objApp As IZBaseApp)
        Dim scene As IZSceneDoc = TryCast(objApp.ActiveDoc, IZSceneDoc)
        If scene Is Nothing Then Exit Sub
        Dim filter As String = String.Join("|", Formats.Keys.Select(Function(k) k.Substring(1) & " (*" & k & ")|*" & k))
        For Each strFile As String In PickFiles(New SaveFileDialog With {.Filter = filter, .FileName = IO.Path.GetFileNameWithoutExtension(objApp.ActiveDoc.Name)})
            Dim eType As eZModelType
            If Not Formats.TryGetValue(IO.Path.GetExtension(strFile), eType) Then Continue For
            ' As 001 does: assemblies (and the unknown-type top) export as IZAssembly, parts as IZPart.
            Dim top As IZElement = scene.GetTopElement()
            If top.Type = eZElementType.Z_ELEMENT_PART Or top.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                CType(top, IZPart).Export(strFile, eType)
            Else
                CType(top, IZAssembly).Export(strFile, eType)
            End If
        Next
    End Sub

End Class
