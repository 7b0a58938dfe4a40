Imports interop.ICApiIronCAD
Imports IPROUserInput

''' <summary>Opens a file into the host, inserts a file into the active scene, saves the active document under a chosen name.</summary>
Public Class IPROExplorer

    Private Const SceneFilter As String = "Scenes (*.ics)|*.ics|Drawings (*.icd)|*.icd|All files (*.*)|*.*"

    Public Sub StartIPROExplorerToOpen(ByVal objApp As IZBaseApp)
        For Each strFile As String In PickFiles(New OpenFileDialog With {.Filter = SceneFilter, .Multiselect = True})
            objApp.OpenFile(strFile, False)
        Next
    End Sub

    ''' <summary>The picked scene files become linked children of the active scene's top assembly.</summary>
    Public Sub StartIPROExplorerToInsert(ByVal objApp As IZBaseApp)
        Dim scene As IZSceneDoc = TryCast(objApp.ActiveDoc, IZSceneDoc)
        If scene Is Nothing Then Exit Sub
        For Each strFile As String In PickFiles(New OpenFileDialog With {.Filter = SceneFilter, .Multiselect = True})
            CType(scene.GetTopElement(), IZAssembly).AddChildFromExternalFile(strFile, True)
        Next
    End Sub

    Public Sub StartIPROExplorerToSave(ByVal objApp As IZBaseApp)
        Dim doc As IZDoc = objApp.ActiveDoc
        If doc Is Nothing Then Exit Sub
        For Each strFile As String In PickFiles(New SaveFileDialog With {.Filter = SceneFilter, .FileName = doc.Name})
            doc.SaveAs(strFile)
        Next
    End Sub

End Class
