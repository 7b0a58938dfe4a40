''' <summary>
''' Entry point of the numbering add-in: 002's numbering button and 027 call it with the selected
''' elements (002's array ends with an empty slot, which the dialog skips).
''' </summary>
Public Class TalreNia

    Public Shared Sub ApplyNumberingToElements(ByVal elements As interop.ICApiIronCAD.IZElement())
        Using dlg As New dlgSetPartNumber()
            dlg.IZElements = elements
            dlg.ShowDialog()
        End Using
    End Sub

End Class
