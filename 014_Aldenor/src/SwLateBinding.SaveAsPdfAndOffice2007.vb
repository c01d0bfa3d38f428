' Shared SwLateBinding members that export Visio pages, an Excel worksheet and Word page ranges to
' files, turn off Word's reading layout, strip hidden information from Visio documents, read shape
' IDs from a Visio selection and save a Word document through SaveAs. Most Office calls go through
' CObj, so the member is resolved at run time instead of being checked against the interop type.
' The Visio helpers and the Word save compare the application version with "12.0" using
' SwString.StrVersionNumberBIsSameOrLaterThanA before calling. WordTurnReadingLayoutOff,
' VisioRemoveHiddenInformation and VisioSelectionGetIDs swallow exceptions, the first
' WordPrintToPDF overload reports them through strError, and the other methods let them propagate.
Imports Microsoft.Office.Interop.Word
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Partial Public Class SwLateBinding

#Region "Visio"

    Public Shared Sub VisioSaveAsPDF(ByVal visDoc As Microsoft.Office.Interop.Visio.Document,
                                     ByVal intFromPage As Integer, ByVal intToPage As Integer,
                                     ByVal strSaveAsFullPath As String)
        CObj(visDoc).ExportAsFixedFormat(FixedFormat:=1, OutputFileName:=strSaveAsFullPath, Intent:=1, PrintRange:=1, FromPage:=intFromPage, ToPage:=intToPage)
    End Sub

#End Region

#Region "Excel"

    Public Shared Sub ExcelSaveAsPDF(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal strSaveAsFullPath As String)
        CObj(xlSheet).ExportAsFixedFormat([Type]:=0, Filename:=strSaveAsFullPath, Quality:=0, IncludeDocProperties:=True)
    End Sub

#End Region

#Region "Word"

    Public Shared Sub WordPrintToPDF(ByVal wdDoc As Microsoft.Office.Interop.Word.Document,
                                     ByVal strSaveAsFullPath As String,
                                     ByRef strError As String)

        Try
            Dim intFromPage = 1
            ' The range runs from page 1 to the page count Word computes, so a 7-page document
            ' exports pages 1 to 7.
            Dim intToPage = wdDoc.ComputeStatistics(WdStatistic.wdStatisticPages, False)
            CObj(wdDoc).ExportAsFixedFormat(OutputFileName:=strSaveAsFullPath, ExportFormat:=17, OptimizeFor:=0, Range:=WdPrintOutRange.wdPrintFromTo, From:=intFromPage, [To]:=intToPage, IncludeDocProps:=True)
        Catch ex As Exception
            ' Only the message is kept, and strError is left untouched on success, so a caller
            ' must reset it beforehand to tell the outcomes apart.
            strError = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Same export as above for a caller-chosen range, but any exception reaches the caller.
    ''' </summary>
    Public Shared Sub WordPrintToPDF(ByVal wdDoc As Microsoft.Office.Interop.Word.Document, ByVal intFromPage As Integer, ByVal intToPage As Integer, ByVal strSaveAsFullPath As String)
        CObj(wdDoc).ExportAsFixedFormat(OutputFileName:=strSaveAsFullPath, ExportFormat:=17, OptimizeFor:=0, Range:=WdPrintOutRange.wdPrintFromTo, From:=intFromPage, [To]:=intToPage, IncludeDocProps:=True)
    End Sub

#End Region

#Region "Excel and Word"

    Public Shared Sub WordTurnReadingLayoutOff(ByVal wdDoc As Microsoft.Office.Interop.Word.Document)
        Try
            ' Any exception is swallowed, so the call does nothing when the view cannot be
            ' reached.
            CObj(wdDoc.ActiveWindow.View).ReadingLayout = False
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Visio"

    Public Shared Sub VisioRemoveHiddenInformation(ByVal visDoc As Microsoft.Office.Interop.Visio.Document)
        Try
            Dim visApp As Microsoft.Office.Interop.Visio.Application = Aldenor.Office.SwVisioDocument.GetApplication(visDoc)
            ' A missing application or an empty version string ends the method without changing
            ' the document.
            If visApp Is Nothing Then Exit Sub
            Dim strVisioVersion As String = Aldenor.Office.SwVisioApplication.GetVersion(visApp)
            If strVisioVersion = String.Empty Then Exit Sub
            If Aldenor.Types.SwString.StrVersionNumberBIsSameOrLaterThanA("12.0", strVisioVersion) Then
                CObj(visDoc).RemoveHiddenInformation(4)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function VisioSelectionGetIDs(ByVal sel As Microsoft.Office.Interop.Visio.Selection) As List(Of Integer)
        Dim listOfIDs As New List(Of Integer)
        Try
            If Aldenor.Types.SwString.StrVersionNumberBIsSameOrLaterThanA("12.0", sel.Application.Version) Then
                Dim arrayIDs As Integer() = Nothing
                ' GetIDs fills arrayIDs through its argument; if it stays Nothing, AddRange throws
                ' and the catch returns the empty list.
                CObj(sel).GetIDs(arrayIDs)
                listOfIDs.AddRange(arrayIDs)
            Else
                ' Shape-by-shape path; an exception partway through returns the IDs gathered up to
                ' that point.
                For Each shpW As Microsoft.Office.Interop.Visio.Shape In sel
                    listOfIDs.Add(shpW.ID)
                Next
            End If
        Catch ex As Exception
        End Try
        Return listOfIDs
    End Function

#End Region

    Public Shared Sub SaveDocumentAsOpenXmlDocument(ByVal doc As Microsoft.Office.Interop.Word.Document, ByVal strFilename As String)
        ' This needs version 12.0 or later, like the same-or-later checks above.
        ' Otherwise nothing is saved, silently.
        If Aldenor.Types.SwString.StrVersionNumberBIsSameOrLaterThanA("12.0", doc.Application.Version) Then
            doc.SaveAs(strFilename, 12)
        End If
    End Sub

End Class
