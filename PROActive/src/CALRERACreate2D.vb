Imports interop.ICApiIronCAD

''' <summary>Creates the CALRERA drawing of the active scene: a new drawing saved beside the scene as &lt;scene&gt;.icd.</summary>
Public Class CALRERACreate2D

    Public Sub StartCreate2D(ByVal objApp As IZBaseApp)
        Dim scene As IZDoc = objApp.ActiveDoc
        If scene Is Nothing Then Exit Sub
        If Not IO.File.Exists(scene.Name) Then
            MessageBox.Show("Save the scene before creating its drawing.", "CALRERA Drawings", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim drawing As IZDoc = objApp.OpenNewDoc(eZDocType.Z_DRAWING, False, True, "")
        drawing.SaveAs(IO.Path.ChangeExtension(scene.Name, ".icd"))
    End Sub

End Class
