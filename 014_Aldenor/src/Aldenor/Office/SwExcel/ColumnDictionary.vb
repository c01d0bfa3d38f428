' Maps the text in a worksheet's header row to 1-based column numbers by scanning that row from
' column 1 to the right. LoadFromWorksheet fills the dictionary, and FindColumnNumber and
' ValidateColumnsExist read it afterwards.
Imports Microsoft.Office.Interop
Imports Aldenor.Office.SwExcel

Namespace Aldenor.Office.SwExcel
    Public Class ColumnDictionary : Inherits Dictionary(Of String, Integer)

        Public Sub LoadFromWorksheet(ByVal xlSheet As Excel.Worksheet,
                                     Optional ByVal intHeaderRow As Integer = 1,
                                     Optional ByVal intLastColumn As Integer = -1)
            Dim intColumn As Integer = 1
            ' With the default intLastColumn of -1, the scan stops at the first blank header, so
            ' headers A, B, blank, D load only A=1 and B=2. A positive intLastColumn skips blanks
            ' and stops after that column.
            Do
                Dim strColumnName As String = Cell.GetCellStringValue(xlSheet, intHeaderRow, intColumn)
                If strColumnName <> String.Empty Then
                    ' Add throws if the same header text appears twice.
                    Me.Add(strColumnName, intColumn)
                Else
                    If intLastColumn = -1 Then Exit Sub
                End If
                intColumn += 1
                If intLastColumn > 0 AndAlso intColumn > intLastColumn Then Exit Sub
            Loop
        End Sub

        Public Function FindColumnNumber(ByVal strColumnName As String) As Integer
            Dim intColumn As Integer
            ' TryGetValue leaves intColumn at 0 when the name is missing, so 0 means not found.
            ' Keys match case-sensitively.
            Me.TryGetValue(strColumnName, intColumn)
            Return intColumn
        End Function

        Public Function ValidateColumnsExist(ByVal strColumnNames As String()) As String
            Dim strErrorList As String = String.Empty
            For Each strColumnName As String In strColumnNames
                If Not Me.ContainsKey(strColumnName) Then
                    strErrorList &= Aldenor.Types.SwString.IIf(strErrorList <> String.Empty, ", ", "") & strColumnName
                End If
            Next
            ' For example, "Unable to find the following columns: Qty, Price". An empty result
            ' means every name was found.
            If (strErrorList <> String.Empty) Then Return "Unable to find the following columns: " & strErrorList
            Return String.Empty
        End Function

    End Class
End Namespace
