' Reads Excel worksheets as tables. One helper finds a column by its header text, one copies a
' sheet's used area into a DataTable cell by cell through interop, and one loads a workbook file's
' active sheet through a database query. The interop helpers take their bounds and detected header
' row from Worksheet.GetUsedArea. The file-based overload opens Excel only to learn the active
' sheet's name, shuts it down, and then reads the data with SQL.
Imports Microsoft.Office.Interop
Imports Aldenor.Data

Namespace Aldenor.Office.SwExcel

    Public Class Table


        Public Shared Function FindColumnByColumnName(ByVal xlSheet As Excel.Worksheet,
                                                      ByVal strColumnName As String,
                                                      Optional ByVal intHeaderRowNumber As Integer = -1) As Integer
            Dim intFirstColumn, intLastColumn, intCurHeaderRowNumber, intLastRow As Integer
            Worksheet.GetUsedArea(xlSheet, intFirstColumn, intLastColumn, intCurHeaderRowNumber, intLastRow, 200)
            ' A caller's header row is used only when it is not -1. Otherwise the row detected by
            ' GetUsedArea is used.
            If intHeaderRowNumber = -1 Then intHeaderRowNumber = intCurHeaderRowNumber
            ' Both sides are lowercased, so the match ignores case. The function returns 0 when no
            ' header in the used columns matches.
            strColumnName = strColumnName.ToLower()
            For i = intFirstColumn To intLastColumn
                If Cell.GetCellStringValue(xlSheet, intHeaderRowNumber, i).ToLower() = strColumnName Then Return i
            Next
            Return 0
        End Function

        Public Shared Function ToDataTable(ByVal xlSheet As Excel.Worksheet, Optional ByVal intHeaderRowNumber As Integer = -1) As DataTable
            Dim dt = New DataTable
            Dim intFirstColumn, intLastColumn, intCurHeaderRowNumber, intLastRow As Integer
            Worksheet.GetUsedArea(xlSheet, intFirstColumn, intLastColumn, intCurHeaderRowNumber, intLastRow, 200)
            If intHeaderRowNumber = -1 Then intHeaderRowNumber = intCurHeaderRowNumber
            'loop thru the columns and add to the datatable
            For i = intFirstColumn To intLastColumn
                Dim strColumnName As String
                strColumnName = Cell.GetCellStringValue(xlSheet, intHeaderRowNumber, i)
                ' Blank header cells get no DataTable column. Columns.Add throws if two headers
                ' have the same text.
                If strColumnName = String.Empty Then Continue For
                dt.Columns.Add(strColumnName)
            Next
            'loop through the rows and add to the datatable
            For b = intHeaderRowNumber + 1 To intLastRow
                ' Adds one DataRow for every sheet row below the header, down to the last used
                ' row, including rows that are blank. All values are stored as strings.
                Dim row = dt.Rows.Add()
                For i = intFirstColumn To intLastColumn
                    Dim strColumnName As String
                    ' The header is read again for every cell so that blank-header columns are
                    ' skipped exactly as they were in the first loop. Each cell therefore costs
                    ' two interop reads.
                    strColumnName = Cell.GetCellStringValue(xlSheet, intHeaderRowNumber, i)
                    If strColumnName = String.Empty Then Continue For
                    row(strColumnName) = Cell.GetCellStringValue(xlSheet, b, i)
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' On failure it returns Nothing with strError filled in. Otherwise it returns the table
        ''' from ExecuteDataTable.
        ''' </summary>
        Public Shared Function ToDataTable(ByVal strFileName As String, ByRef strError As String) As DataTable
            ToDataTable = Nothing
            Try
                'open workbook
                Dim xlBook As Excel.Workbook = Application.OpenWorkbook(strFileName, True, strError)
                If strError <> String.Empty Then Return Nothing
                'get sheet name
                Dim strSheetName As String = String.Empty
                Dim xlSheet As Excel.Worksheet = Workbook.GetActiveWorksheet(xlBook)
                If xlSheet IsNot Nothing Then strSheetName = xlSheet.Name
                'close workbook
                Dim xlApp As Excel.Application = xlBook.Application
                Workbook.CloseWorkbook(xlBook)

                Application.ShutdownApplication(xlApp)
                Application.KillAllDeadInstances()
                If strSheetName = String.Empty Then
                    strError = "Unable to find active worksheet"
                    Exit Function
                End If
                'load datatable
                Dim strSql As String = "SELECT * FROM [" + strSheetName + "$]"

                Dim db As New SwDbConnection(strFileName)
                ToDataTable = db.ExecuteDataTable(strSql, strError)
                If strError <> String.Empty Then Exit Function
            Catch
                ' Any exception replaces whatever error text was set earlier with this generic
                ' message.
                strError = "Unable to load Table from '" + strFileName + "'"
            End Try
        End Function

    End Class

End Namespace
