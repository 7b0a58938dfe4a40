''' <summary>
''' The user's choice (settings dialog, "multiple dialogs") to let a new action start while a
''' suite dialog is still open. Stored per user, default off.
''' </summary>
Public Module MultiActionSettings

    Public Sub SetMultiActionAllowed(ByVal bAllowed As Boolean)
        SaveSetting("IronPROXT-Settings", "Dialogs", "MultiActionAllowed", If(bAllowed, "1", "0"))
    End Sub

    Public Function IsMultiActionAllowed() As Boolean
        Return GetSetting("IronPROXT-Settings", "Dialogs", "MultiActionAllowed", "0") = "1"
    End Function

End Module
