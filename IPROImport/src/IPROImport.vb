Imports interop.ICApiIronCAD
Imports IPROUserInput

''' <summary>Imports the 3D files the user picks into the active scene (a new scene when none is open).</summary>
Public Class IPROImport

    Public Sub StartImportManager(ByVal objApp As IZBaseApp)
        Dim files As String() = PickFiles(New OpenFileDialog With {.Multiselect = True,
            .Filter = "3D models (*.sat;*.x_t;*.x_b;*.stp;*.step;*.igs;*.iges;*.stl;*.wrl;*.obj)|*.sat;*.x_t;*.x_b;*.stp;*.step;*.igs;*.iges;*.stl;*.wrl;*.obj|All files (*.*)|*.*"})
        If files.Length = 0 Then Exit Sub
        Dim scene As IZSceneDoc = TryCast(objApp.ActiveDoc, IZSceneDoc)
        If scene Is Nothing Then scene = CType(objApp.OpenNewDoc(eZDocType.Z_SCENE, False, True, ""), IZSceneDoc)
        For Each strFile As String In files
            scene.ImportModel(strFile, False)
        Next
    End Sub

End Class
