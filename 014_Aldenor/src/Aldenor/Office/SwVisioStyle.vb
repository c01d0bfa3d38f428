Imports Microsoft.Office.Interop.Visio
Imports Microsoft.Office.Interop

Namespace Aldenor.Office
''' <summary>
''' Functions that deal with Visio Style
''' </summary>
''' <remarks>
''' http://www.vbforums.com/showthread.php?470074-"Style-object-no-longer-valid"-when-using-API-from-.NET-code
''' </remarks>
Public Class SwVisioStyle

  ''' <summary>
  ''' Get the visio application
  ''' </summary>
  ''' <param name="visStyle">a visio style</param>
  ''' <returns>visio application</returns>
  Public Shared Function GetApplication(ByVal visStyle As Visio.Style) As Visio.Application
    '-----------------------------------------------------------------------------------------------------------------
    If Not StyleIsAvailable(visStyle) Then Return Nothing

    ' Stat can read 0 and this access can still fail. Any exception becomes Nothing, the same
    ' result as for a style that is unavailable.
    Try
      Return visStyle.Application
    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Get the document of a style
  ''' </summary>
  ''' <param name="visStyle">a visio style</param>
  ''' <returns>visio document</returns>
  Public Shared Function GetDocument(ByVal visStyle As Visio.Style) As Visio.Document
    '-----------------------------------------------------------------------------------------------------------------
    If Not StyleIsAvailable(visStyle) Then Return Nothing

    Try
      Return visStyle.Document
    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Check if style is available
  ''' </summary>
  ''' <param name="visStyle">A Visio style</param>
  ''' <returns></returns>
  Public Shared Function StyleIsAvailable(ByVal visStyle As Visio.Style) As Boolean
    '-----------------------------------------------------------------------------------------------------------------

    If visStyle Is Nothing Then Return False

    Try
      ' Only a Stat of exactly 0 counts as available. Any other flag returns False.
      Return visStyle.Stat = 0
    Catch ex As Exception

    End Try

    ' Reached only when reading Stat throws, so an unreadable style also counts as unavailable.
    Return False

  End Function

End Class
End Namespace
