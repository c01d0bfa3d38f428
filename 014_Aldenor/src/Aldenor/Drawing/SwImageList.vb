' Copies a Windows Forms ImageList by carrying over its colour depth, image size and transparent
' colour, and adding a clone of each keyed image. Exceptions are swallowed, so a partial copy can
' be returned.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Aldenor

Namespace Aldenor.Drawing
  Public Class SwImageList
    Public Shared Function Clone(ByVal listImages As System.Windows.Forms.ImageList) As System.Windows.Forms.ImageList
      Dim newList As New System.Windows.Forms.ImageList
      Try
        newList.ColorDepth = listImages.ColorDepth
        newList.ImageSize = listImages.ImageSize
        For Each strKey As String In listImages.Images.Keys
          newList.Images.Add(strKey, TryCast(listImages.Images.Item(strKey).Clone, Image))
        Next
        newList.TransparentColor = listImages.TransparentColor
      Catch ex As Exception

      End Try
      Return newList
    End Function

  End Class
End Namespace
