' Holds controller descriptions loaded from a data table or an Excel worksheet and finds one by
' name. LoadFromSpreadsheet queries the worksheet into a table and hands it to LoadFromTable,
' which builds one entry per row.
Option Explicit On
Option Strict On

Imports Aldenor.Data
Imports System
Imports System.Collections.Generic

Namespace Prometheus
    Public Class VeltaLiaPrometheusControllerInfoList
        Inherits List(Of VeltaLiaPrometheusControllerInfo)

        Public Function FindByControllerName( _
                ByVal strControllerName As String _
            ) As VeltaLiaPrometheusControllerInfo

            ' Both sides are lowercased, so the match ignores case; the first matching entry wins
            ' and Nothing is returned when none matches.
            strControllerName = strControllerName.ToLower()
            For Each controllerInfo As VeltaLiaPrometheusControllerInfo In Me
                If controllerInfo.ControllerName.ToLower() = strControllerName Then
                    Return controllerInfo
                End If
            Next

            Return Nothing
        End Function

        Public Function LoadFromTable( _
                ByVal dt As DataTable _
            ) As String

            Dim strResult As String = String.Empty
            Dim controllerInfo As VeltaLiaPrometheusControllerInfo

            ' Rows are appended to whatever the list already holds, so loading twice keeps both
            ' sets; the result is always an empty string.
            For Each dr As DataRow In dt.Rows
                controllerInfo = VeltaLiaPrometheusControllerInfo.LoadFromDataRow(dr)
                Me.Add(controllerInfo)
            Next

            Return strResult
        End Function

        Public Function LoadFromSpreadsheet( _
                ByVal strXlsFileName As String, _
                ByVal strWorksheetName As String _
            ) As String

            Dim strResult As String = String.Empty

            Dim dbConnection As New SwDbConnection(strXlsFileName)
            ' A ']' in the sheet name is doubled so it stays inside the bracketed identifier, and
            ' '$' marks it as a worksheet: 'Sheet]1' becomes SELECT * FROM [Sheet]]1$].
            Dim strSelect As String = "SELECT * FROM [" + Replace(strWorksheetName, "]", "]]") + "$]"
            Dim dt As DataTable = dbConnection.ExecuteDataTable(strSelect, "ControllerInfo", strResult)
            ' A Nothing table means the query failed, and the error text written into strResult is
            ' returned.
            If dt Is Nothing Then Return strResult

            strResult = LoadFromTable(dt)
            If strResult <> String.Empty Then Return strResult

            Return strResult

        End Function

    End Class
End Namespace
