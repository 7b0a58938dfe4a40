Imports interop.ICApiIronCAD
Imports IPROUserInput

''' <summary>Files attached to an element (attribute set IPROAttachment, one path per attribute): add, open, and whether there are any.</summary>
Public Class IPROAttachment

    Private Const SetName As String = "IPROAttachment"

    Public Sub CmdAddAttachmentToElement(ByVal element As IZElement)
        Dim files As String() = PickFiles(New OpenFileDialog With {.Multiselect = True, .Filter = "All files (*.*)|*.*"})
        If files.Length = 0 Then Exit Sub
        Dim atSet As IZAttributeSet = element.AttributeMgr.GetAttributeSet(SetName)
        If atSet Is Nothing Then atSet = element.AttributeMgr.CreateAttributeSet(SetName)
        For Each strFile As String In files
            ' Attachments is re-read for each file, so a path already stored is skipped. New names
            ' follow the current count: a set holding two entries gets "File3" next.
            If Not Attachments(element).Contains(strFile) Then atSet.Add("File" & (atSet.Count + 1), strFile, False)
        Next
    End Sub

    ''' <summary>Opens the attachments the user ticks with the program the system gives their type.</summary>
    Public Sub CmdOpenAttachmentDialog(ByVal element As IZElement)
        Dim chosen As List(Of String) = ChooseItems("Attachments of " & element.Name, Attachments(element))
        ' Nothing ends the command; an empty list just opens no file.
        If chosen Is Nothing Then Exit Sub
        For Each strFile As String In chosen
            Try
                ' Each path goes to the shell, which picks the program for its type. A failure is
                ' reported for that file only and the loop moves on.
                Process.Start(strFile)
            Catch ex As Exception
                MessageBox.Show(ex.Message, strFile, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The argument arrives as Object; anything that is not an IZElement makes the cast throw
    ''' InvalidCastException.
    ''' </summary>
    Public Shared Function AreThereAttachements(ByVal element As Object) As Boolean
        Return Attachments(CType(element, IZElement)).Count > 0
    End Function

    Private Shared Function Attachments(ByVal element As IZElement) As List(Of String)
        Dim result As New List(Of String)
        Dim atSet As IZAttributeSet = element.AttributeMgr.GetAttributeSet(SetName)
        If atSet IsNot Nothing Then
            ' Attributes are indexed from 1, and every attribute's value is taken as a path,
            ' whatever its name.
            For i As Integer = 1 To atSet.Count
                result.Add(CStr(atSet.Item(i).AttributeValue))
            Next
        End If
        Return result
    End Function

End Class
