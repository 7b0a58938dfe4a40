Partial Class dlgGears
    Inherits System.Windows.Forms.Form

End Class
