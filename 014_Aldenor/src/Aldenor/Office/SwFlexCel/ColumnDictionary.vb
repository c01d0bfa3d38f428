' Maps the header text in one worksheet row to 1-based column numbers. It then answers lookups and
' reports which required headers are missing. Call LoadFromWorksheet first: until then, lookups
' return 0 and every name is reported as missing.
Imports FlexCel.Core
Imports FlexcEl.XlsAdapter
Imports Aldenor.Types

Namespace Aldenor.Office.SwFlexCel
''' <summary>
''' The default comparer is used, so header matches are exact and case-sensitive.
''' </summary>
Public Class ColumnDictionary
    Inherits Dictionary(Of String, Integer)  ' Header Name, Column Number

    Public Sub LoadFromWorksheet(ByVal fxlSheet As XlsFile, Optional ByVal intHeaderRow As Integer = 1,
                                 Optional ByVal intLastColumn As Integer = -1)
        Dim strThisHeader As String
        Dim intCol As Integer = 1

        ' When intLastColumn is -1, the scan stops at the first blank header. When it is positive,
        ' blank headers are skipped and the scan ends after that column. A repeated header makes
        ' Add throw, and nothing here catches it.
        Do
            strThisHeader = Cell.GetCellStringValue(fxlSheet, intHeaderRow, intCol)
            If strThisHeader <> String.Empty Then
                Me.Add(strThisHeader, intCol)
            ElseIf intLastColumn = -1 Then
                Exit Do
            End If
            intCol += 1  'Process the next column

            'Optionally, we can establish a list of columns we want to look for without processing the whole worksheet
            If intLastColumn > 0 AndAlso intCol > intLastColumn Then Exit Do
        Loop

    End Sub

    Public Function FindColumnNumber(ByVal strColumnName As String) As Integer
        Dim intColNumber As Integer
        ' A missing name leaves 0, which can never be a real 1-based column.
        TryGetValue(strColumnName, intColNumber)
        Return intColNumber
    End Function

    Public Function ValidateColumnsExist(ByVal strColumnNames() As String) As String
        Dim strError As String = String.Empty

        For Each strColumnName As String In strColumnNames
            If Not ContainsKey(strColumnName) Then
                ' For example, if Name and Qty are missing, the result is "Unable to find the
                ' following columns: Name, Qty".
                strError &= SwString.IIf(strError <> String.Empty, ", ", "") & strColumnName
            End If
        Next
        If strError <> String.Empty Then Return "Unable to find the following columns: " & strError

        Return String.Empty
    End Function

End Class
End Namespace
