''' <summary>
''' Shared helpers that print a Visio page range, an Excel worksheet or a Word page range to a file
''' through a named printer, with no exception handling of their own. The Visio call is late-bound
''' through CObj, while Excel and Word use the interop types directly.
''' </summary>
Public Class SwLateBinding

#Region "Visio"

    Public Shared Sub VisioPrintOut(ByVal visDoc As Microsoft.Office.Interop.Visio.Document,
                                    ByVal intFromPage As Integer, ByVal intToPage As Integer,
                                    ByVal strPsPrinterName As String, ByVal strOutputPsFileName As String)
        CObj(visDoc).PrintOut(PrintRange:=1, FromPage:=intFromPage, ToPage:=intToPage, PrinterName:=strPsPrinterName, PrintToFile:=True, OutputFileName:=strOutputPsFileName)
    End Sub

#End Region

#Region "Excel"

    Public Shared Sub ExcelPrintOut(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet,
                                    ByVal strPsPrinterName As String, ByVal strOutputPsFileName As String)
        ' Positional arguments: the fifth is the printer name, the sixth (True) prints to file and
        ' the eighth is the output file name.
        xlSheet.PrintOut(, , , , strPsPrinterName, True, , strOutputPsFileName)
    End Sub

#End Region

#Region "Word"

    Public Shared Sub WordPrintOut(ByVal wdDoc As Microsoft.Office.Interop.Word.Document, ByVal strPsPrinterName As String, ByVal intFromPage As Integer, ByVal intToPage As Integer, ByVal strOutputPsFileName As String)
        ' ActivePrinter belongs to the Word application rather than the document, so switching it
        ' affects every open document until it is restored.
        Dim sPrinterSaveas As String = wdDoc.Application.ActivePrinter
        Try
            wdDoc.Application.ActivePrinter = strPsPrinterName
            wdDoc.PrintOut(, , Microsoft.Office.Interop.Word.WdPrintOutRange.wdPrintFromTo, strOutputPsFileName, intFromPage.ToString, intToPage.ToString, , , , , True)
        Finally
            ' The saved printer is restored even when PrintOut throws.
            wdDoc.Application.ActivePrinter = sPrinterSaveas
        End Try
    End Sub

#End Region

End Class
