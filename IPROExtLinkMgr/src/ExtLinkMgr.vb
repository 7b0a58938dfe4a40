Imports interop.ICApiIronCAD
Imports IPROUserInput

''' <summary>The active scene's links to external files: relink one, save the scene with its linked files into one folder, replace an element by a file.</summary>
Public Class ExtLinkMgr

    Private Const FileFilter As String = "Scenes and parts (*.ics;*.icp)|*.ics;*.icp|All files (*.*)|*.*"

    ''' <summary>Lists the linked elements; the one the user ticks is linked to the file picked next.</summary>
    Public Sub StartExternalLinkMgr(ByVal objApp As IZBaseApp)
        Dim scene As IZSceneDoc = TryCast(objApp.ActiveDoc, IZSceneDoc)
        If scene Is Nothing Then Exit Sub
        Dim links As New Dictionary(Of String, IZElement)
        For Each elem As IZElement In LinkedElements(scene.GetTopElement())
            links(elem.Name & " [" & elem.Id & "]: " & LinkOf(elem)) = elem
        Next
        Dim chosen As List(Of String) = ChooseItems("External links", links.Keys)
        If chosen Is Nothing OrElse chosen.Count = 0 Then Exit Sub
        ReplaceElement(links(chosen(0)))
    End Sub

    ''' <summary>Saves the scene and its linked files into the folder of the scene file the user picks; the links then point there.</summary>
    Public Sub SaveFileToPackage(ByVal objApp As IZBaseApp)
        Dim scene As IZSceneDoc = TryCast(objApp.ActiveDoc, IZSceneDoc)
        If scene Is Nothing Then Exit Sub
        For Each strFile As String In PickFiles(New SaveFileDialog With {.Filter = FileFilter, .FileName = objApp.ActiveDoc.Name})
            Dim strFolder As String = IO.Path.GetDirectoryName(strFile)
            For Each elem As IZElement In LinkedElements(scene.GetTopElement())
                CObj(elem).SaveAs(strFolder & "\" & IO.Path.GetFileName(LinkOf(elem).Replace("\", "/")), True)
            Next
            objApp.ActiveDoc.SaveAs(strFile)
        Next
    End Sub

    Public Sub ReplaceSelectedElementCMD(ByVal element As IZElement)
        ReplaceElement(element)
    End Sub

    ''' <summary>Puts a link to the file the user picks in element's place (same parent, same position) and removes element.</summary>
    Private Sub ReplaceElement(ByVal element As IZElement)
        For Each strFile As String In PickFiles(New OpenFileDialog With {.Filter = FileFilter})
            Dim newElem As IZElement = CType(element.GetParent(), IZAssembly).AddChildFromExternalFile(strFile, True)
            CType(newElem, IZSceneElement).SetTransformToParent(CType(element, IZSceneElement).GetTransformToParent())
            element.Remove()
        Next
    End Sub

    Private Function LinkOf(ByVal elem As IZElement) As String
        Return CStr(CObj(elem).GetExternallyLinkedInfo(False))
    End Function

    Private Function LinkedElements(ByVal elem As IZElement) As List(Of IZElement)
        Dim result As New List(Of IZElement)
        Dim child As IZElement = elem.GetFirstChild()
        While child IsNot Nothing
            If child.Type = eZElementType.Z_ELEMENT_PART Or child.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                If LinkOf(child) <> "" Then result.Add(child) Else result.AddRange(LinkedElements(child))
            End If
            child = elem.GetNextChild()
        End While
        Return result
    End Function

End Class
