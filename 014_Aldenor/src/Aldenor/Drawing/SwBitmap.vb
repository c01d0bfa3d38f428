' Static helpers that produce GDI+ Bitmap objects. They can choose one of two bitmaps by a
' condition, or load one from a path, reporting failure through a ByRef message and a Nothing
' result instead of an exception. They can also create a bitmap of a given size and pixel format
' filled with one colour.
Imports System.Drawing

Namespace Aldenor.Drawing
  Public Class SwBitmap
    Public Shared Function IIf(ByVal boolCondition As Boolean, ByVal bmpTrue As Bitmap, ByVal bmpFalse As Bitmap) As Bitmap
      If boolCondition Then
        Return bmpTrue
      Else
        Return bmpFalse
      End If
    End Function
    Public Shared Function LoadFromFile(ByVal strFileName As String, ByRef strError As String) As Bitmap
      Try
        strError = String.Empty
        ' The existence check gives a plain message for a missing file; other failures, such as an
        ' unreadable format, reach the Catch and return the exception's message.
        If Not Aldenor.IO.SwFile.FileExists(strFileName) Then
          strError = "File '" & strFileName & "' does not exist."
          Return Nothing
        End If
        Return New System.Drawing.Bitmap(strFileName)
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
    End Function
    Public Shared Function CreateBitmap(ByVal intWidth As Integer, _
                                        ByVal intHeight As Integer, _
                                        ByVal colorFillColor As System.Drawing.Color, _
                                        Optional ByVal pixelFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb) As Bitmap
      ' A zero or negative width or height returns Nothing before any bitmap is built, so callers
      ' must test the result.
      If (intWidth <= 0) Then Return Nothing
      If (intHeight <= 0) Then Return Nothing
      Dim bmp As Bitmap = New System.Drawing.Bitmap(intWidth, intHeight, pixelFormat)
      Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
      Dim rect As System.Drawing.Rectangle = New System.Drawing.Rectangle(0, 0, intWidth, intHeight)
      Dim br As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(colorFillColor)
      g.FillRectangle(br, rect)
      br.Dispose()
      g.Dispose()
      Return bmp
    End Function
  End Class
End Namespace
