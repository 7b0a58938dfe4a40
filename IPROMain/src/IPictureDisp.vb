''' <summary>Turns an image into the picture object the host's command buttons take (002's icons).</summary>
Public Class IPictureDisp

    Public Shared Function FromImage(ByVal image As System.Drawing.Image) As stdole.IPictureDisp
        Return New PictureDispImage(image)
    End Function

End Class

''' <summary>An image passed to the host as a stdole.IPictureDisp; the host reads Image to draw it.</summary>
Public Class PictureDispImage
    Implements stdole.IPictureDisp

    Public ReadOnly Property Image As System.Drawing.Image

    Public Sub New(ByVal image As System.Drawing.Image)
        Me.Image = image
    End Sub

End Class
