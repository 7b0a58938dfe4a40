''' <summary>
''' Tells the add-ins whether a suite dialog is still open in the host's process, so that a
''' second command or drop does not start while one is running.
''' </summary>
Public Class GetICOpenWindows

    ''' <summary>
    ''' True when no suite dialog is open, or when the user allows several actions at once
    ''' (IsMultiActionAllowed). The add-ins run in the host's process (processId), so its open
    ''' forms are this process's: a suite dialog is a visible form whose class is not the host
    ''' program's nor a plain framework form.
    ''' </summary>
    Public Function AreAllDialogsClosed(ByVal processId As Integer) As Boolean
        If IsMultiActionAllowed() Then Return True
        Dim asmHost As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
        For Each frm As Form In Application.OpenForms
            Dim asmForm As System.Reflection.Assembly = frm.GetType().Assembly
            If frm.Visible AndAlso asmForm IsNot asmHost AndAlso asmForm IsNot GetType(Form).Assembly Then Return False
        Next
        Return True
    End Function

End Class
