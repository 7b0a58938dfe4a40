''' <summary>
''' Declares a public class; its body here adds no members or logic.
''' </summary>
Public Class dlgICVellavik

End Class
