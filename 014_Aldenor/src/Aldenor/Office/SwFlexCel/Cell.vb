Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace Aldenor.Office.SwFlexCel
Public Class Cell

    ''' <summary>
    ''' The cell's text as shown (a formula gives its result); an empty cell gives "".
    ''' </summary>
    Public Shared Function GetCellStringValue(fxlSheet As XlsFile, intRow As Integer, intColumn As Integer) As String
        Dim str As Object = fxlSheet.GetStringFromCell(intRow, intColumn)
        If str Is Nothing Then Return String.Empty
        Return str.ToString
    End Function

    Public Shared Sub SetCellValue(fxlSheet As XlsFile, intRow As Integer, intColumn As Integer, strValue As String)
        fxlSheet.SetCellValue(intRow, intColumn, strValue)
    End Sub

    Public Shared Sub SetCellValue(fxlSheet As XlsFile, intRow As Integer, intColumn As Integer, strValue As String, ByRef strError As String)
        Try
            fxlSheet.SetCellValue(intRow, intColumn, strValue)
        Catch ex As Exception
            strError = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' DBNull and Nothing leave the cell empty; other values keep their type (number, date, boolean, text).
    ''' </summary>
    Public Shared Sub SetCellValueForObject(fxlSheet As XlsFile, intRow As Integer, intColumn As Integer, objValue As Object)
        If objValue Is Nothing OrElse IsDBNull(objValue) Then Exit Sub
        fxlSheet.SetCellValue(intRow, intColumn, objValue)
    End Sub

    Public Shared Function GetCellFormat(fxlSheet As XlsFile, intRow As Integer, intColumn As Integer) As TFlxFormat
        Return fxlSheet.GetFormat(fxlSheet.GetCellFormat(intRow, intColumn))
    End Function

End Class
End Namespace
