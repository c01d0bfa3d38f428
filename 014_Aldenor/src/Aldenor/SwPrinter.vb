' Lists the names of the printers installed on this machine, as the print system reports them.
Imports System
Imports System.Drawing.Printing

Namespace Aldenor
Public Class SwPrinter

    Public Shared Function GetInstalledPrinters() As List(Of String)
        Dim objList As New List(Of String)
        Try
            For Each strName As String In PrinterSettings.InstalledPrinters
                objList.Add(strName)
            Next
        Catch ex As Exception

        End Try
        ' On any error, the names gathered so far are returned, possibly none.
        Return objList
    End Function

End Class
End Namespace
