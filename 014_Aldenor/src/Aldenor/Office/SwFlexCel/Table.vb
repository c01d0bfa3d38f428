' Converts spreadsheet data into a DataTable in two ways. The first reads the used cells of an
' open XlsFile sheet and takes column names from a header row. The second opens a workbook file,
' finds its active sheet's name, and queries that sheet through SwDbConnection with a SELECT. That
' overload reports problems through its ByRef error string rather than by throwing.
Imports FlexCel.XlsAdapter
Imports Aldenor.Data

Namespace Aldenor.Office.SwFlexCel
    Public Class Table
        Public Shared Function ToDataTable(xlSheet As XlsFile, Optional intHeaderRowNumber As Integer = -1) As DataTable
            Dim dtTable As New DataTable
            Dim intStartCol As Integer
            Dim intEndCol As Integer
            Dim intStartRow As Integer
            Dim intEndRow As Integer
            Worksheet.GetUsedArea(xlSheet, intStartCol, intEndCol, intStartRow, intEndRow)
            ' -1 means the first used row is the header, so used rows 3 to 10 give header row 3
            ' and data rows 4 to 10.
            If intHeaderRowNumber = -1 Then intHeaderRowNumber = intStartRow

            For c As Integer = intStartCol To intEndCol
                Dim strColumnName As String = Cell.GetCellStringValue(xlSheet, intHeaderRowNumber, c)
                ' A blank header cell adds no column, so its data is also skipped below.
                If strColumnName = String.Empty Then Continue For
                dtTable.Columns.Add(strColumnName)
            Next

            For r As Integer = intHeaderRowNumber + 1 To intEndRow
                ' A row is added for every sheet row below the header, even an empty one.
                Dim dtRow As DataRow = dtTable.Rows.Add()
                For c As Integer = intStartCol To intEndCol
                    ' The header is re-read here to map each cell to its named column.
                    Dim strColumnName As String = Cell.GetCellStringValue(xlSheet, intHeaderRowNumber, c)
                    If strColumnName = String.Empty Then Continue For
                    dtRow(strColumnName) = Cell.GetCellStringValue(xlSheet, r, c)
                Next
            Next

            Return dtTable
        End Function

        Public Shared Function ToDataTable(strFileName As String, ByRef strError As String) As DataTable
            Dim dtTable As DataTable = Nothing
            Try
                Dim xlBook As XlsFile = Application.OpenWorkbook(strFileName, True, strError)
                If strError <> String.Empty Then
                    Return Nothing
                End If
                Dim strSheet As String = xlBook.ActiveSheetByName
                If strSheet = String.Empty Then
                    strError = "Unable to find active worksheet"
                    Exit Try
                End If
                Dim strSql = "SELECT * FROM [" & strSheet & "$]"
                Dim db As New SwDbConnection(strFileName)
                dtTable = db.ExecuteDataTable(strSql, strError)
                If strError <> String.Empty Then Exit Try
            Catch ex As Exception
                ' Replaces any earlier message; dtTable is usually still Nothing here.
                strError = "Unable to load Table from '" & strFileName & "'"
            End Try
            Return dtTable
        End Function
    End Class
End Namespace
