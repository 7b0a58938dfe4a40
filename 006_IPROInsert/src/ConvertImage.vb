''' <summary>Turns the picture the host hands out for a scene file (its thumbnail) into an Image for the list.</summary>
Friend Class ConvertImage

    Public Shared Function Convert(ByVal objPicture As stdole.IPictureDisp) As Image
        Dim objPictureImage As IPROMain.PictureDispImage = TryCast(objPicture, IPROMain.PictureDispImage)
        If objPictureImage Is Nothing Then Return Nothing
        Return objPictureImage.Image
    End Function

End Class
