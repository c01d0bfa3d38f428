''' <summary>
''' Image file helpers.
''' </summary>
Public Class SwDrawingCs

    ''' <summary>
    ''' Writes the bitmap as a GIF file; returns "" or the error.
    ''' </summary>
    Public Shared Function SaveBitmapToGif(bmp As Bitmap, strFullFileName As String) As String
        Try
            bmp.Save(strFullFileName, Imaging.ImageFormat.Gif)
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Class
