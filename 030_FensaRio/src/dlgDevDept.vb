''' <summary>The window that holds the 3D viewport in which the room's solids are built and exported.</summary>
Public Class dlgDevDept
    Inherits Form

    Public ReadOnly ViewportLayout As New devDept.Eyeshot.ViewportLayout With {.Dock = DockStyle.Fill}

    Public Sub New()
        Controls.Add(ViewportLayout)
    End Sub
End Class
