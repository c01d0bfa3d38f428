' Loads report definitions from XML template files in the application's Reports folder and applies
' their page layout to Excel worksheets. LoadReports scans every "*.ssr" file there, and each
' file's LoadFromXml turns each /QtReports/QtReport element into a VeltaLiaReport. Each report
' reads its properties, its column names and a PageSetup child into VeltaLiaReportPageSetup. That
' page setup later writes to a worksheet only the orientation, paper size and fit-to-page counts
' it recognises. Errors travel back as strings, and the first failure stops loading.
Option Strict Off
Option Explicit On

Imports System.Collections
Imports System.Collections.Generic
Imports System.Xml
Imports Aldenor.Xml
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Excel = Microsoft.Office.Interop.Excel

Namespace Node.Reports

  ''' <summary>
  ''' Page layout for one report; fields keep their initial values when no PageSetup element exists.
  ''' </summary>
  Public Class VeltaLiaReportPageSetup
    Public PageOrientation As VeltaLiaReportPageOrientation
    Public PaperSize As VeltaLiaReportPaperSize
    Public FitToPagesWide As Integer
    Public FitToPagesTall As Integer

    Public Sub LoadFromXml(xmlPageLayout As XmlNode)
      If xmlPageLayout Is Nothing Then Return
      ' Missing elements fall back to Unknown for the enums and 0 for the page counts.
      PageOrientation = SwXml.SelectSingleNodeInnerTextAsEnum(xmlPageLayout, "Orientation", VeltaLiaReportPageOrientation.Unknown)
      PaperSize = SwXml.SelectSingleNodeInnerTextAsEnum(xmlPageLayout, "PaperSize", VeltaLiaReportPaperSize.Unknown)
      FitToPagesWide = SwXml.SelectSingleNodeInnerTextAsInteger(xmlPageLayout, "FitToPagesWide", 0)
      FitToPagesTall = SwXml.SelectSingleNodeInnerTextAsInteger(xmlPageLayout, "FitToPagesTall", 0)
    End Sub

    Public Sub ApplyToWorksheet(xlsSheet As Excel.Worksheet)


      ' Unknown falls through both cases, which leaves the sheet's existing orientation untouched;
      ' the same holds for paper size.
      Select Case PageOrientation
        Case VeltaLiaReportPageOrientation.Portrait
          xlsSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlPortrait
        Case VeltaLiaReportPageOrientation.Landscape
          xlsSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
      End Select

      Select Case PaperSize
        Case VeltaLiaReportPaperSize.Letter
          xlsSheet.PageSetup.PaperSize = Excel.XlPaperSize.xlPaperLetter
        Case VeltaLiaReportPaperSize.Legal
          'xlp_Legal = 5
          xlsSheet.PageSetup.PaperSize = Excel.XlPaperSize.xlPaperLegal
        ' Tabloid is tried first and Ledger only if Excel throws; if both throw, the paper size is
        ' left as it was and no error reaches the caller.
        Case VeltaLiaReportPaperSize.Ledger
          'xlp_Tabloid = 3
          'xlp_Ledger = 4
          Try
            xlsSheet.PageSetup.PaperSize = Excel.XlPaperSize.xlPaperTabloid
          Catch ex As Exception
            Try
              xlsSheet.PageSetup.PaperSize = Excel.XlPaperSize.xlPaperLedger
            Catch ex2 As Exception
              ' could not find either of the two
            End Try
          End Try
      End Select

      ' Zero means "leave Excel's setting alone"; for example, Wide 1 and Tall 0 sets only the
      ' width.
      If FitToPagesWide > 0 Then
        xlsSheet.PageSetup.FitToPagesWide = FitToPagesWide
      End If
      If FitToPagesTall > 0 Then
        xlsSheet.PageSetup.FitToPagesTall = FitToPagesTall
      End If
    End Sub
  End Class
  ''' <summary>
  ''' One report template: its name, title, target item type, column list and page layout.
  ''' </summary>
  Public Class VeltaLiaReport

    Public XmlReport As XmlElement
    Public Name As String = "Report"
    Public Title As String = String.Empty
    Public Category As String = String.Empty
    Public UseAsPropertySheet As Boolean
    Public ItemType As VeltaLiaGraphNodeSetName
    ''' <summary>
    ''' LoadFromXml appends to this list without clearing it.
    ''' </summary>
    Public ColumnNames As New Generic.List(Of String)
    Public PageSetup As New VeltaLiaReportPageSetup

    ''' <summary>
    ''' The title is what a list or combo box shows for this report.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return Me.Title
    End Function

    Public Function LoadFromXml(xmlReport As XmlNode) As String
      Dim strError As String = String.Empty

      ' ItemType defaults to All when the element is missing.
      Me.ItemType = SwXml.SelectSingleNodeInnerTextAsEnum(Of VeltaLiaGraphNodeSetName)(xmlReport, "Properties/ItemType", VeltaLiaGraphNodeSetName.All)
      Me.Name = SwXml.SelectSingleNodeInnerText(xmlReport, "Properties/Name", "Report")
      ' The title falls back to the name just read, so a report with only Name "Sales" gets the
      ' title "Sales"; this line must stay after the Name line.
      Me.Title = SwXml.SelectSingleNodeInnerText(xmlReport, "Properties/Title", Me.Name)
      ' A missing flag is parsed from the fallback "false".
      Me.UseAsPropertySheet = Global.Aldenor.Types.SwBoolean.Parse(SwXml.SelectSingleNodeInnerText(xmlReport, "Properties/UseAsPropertySheet", "false"))

      For Each xmlColumn As XmlNode In xmlReport.SelectNodes("Columns/Column")
        ColumnNames.Add(xmlColumn.InnerText)
      Next

      Me.PageSetup.LoadFromXml(xmlReport.SelectSingleNode("PageSetup"))

      Return strError
    End Function
  End Class

  Public Class VeltaLiaReportList
    Inherits Generic.List(Of VeltaLiaReport)

#Region "Public functions"

    ''' <summary>
    ''' Compares both names lowercased and returns the first match, or Nothing if there is none.
    ''' </summary>
    Public Function FindByName(strReportName As String) As VeltaLiaReport
      Dim qtReport As VeltaLiaReport

      For Each qtReport In Me
        If qtReport.Name.ToLower = strReportName.ToLower Then
          Return qtReport
        End If
      Next

      Return Nothing
    End Function

#End Region

#Region "Private functions"
    ''' <summary>
    ''' Appends the templates from one file to this list.
    ''' </summary>
    Public Function LoadFromXml(strReportFileName As String) As String
      Dim strError As String = String.Empty
      Dim xmlReportTemplates As XmlDocument
      Dim xmlTemplate As XmlNode
      Dim qtReport As VeltaLiaReport

      xmlReportTemplates = SwXml.Load(strReportFileName, strError)
      ' SwXml.Load fills strError by reference; the message is then prefixed with the file name.
      If xmlReportTemplates Is Nothing Then
        strError = "Unable to load report templates from '" & strReportFileName & "': " & strError
        Return strError
      End If

      For Each xmlTemplate In xmlReportTemplates.SelectNodes("/QtReports/QtReport")
        qtReport = New VeltaLiaReport
        strError = qtReport.LoadFromXml(xmlTemplate)

        If Not strError = String.Empty Then
          strError = "Unable to load report template from '" & strReportFileName & "': " & strError
          ' Stops at the first bad template; templates already added from this file stay in the
          ' list.
          Exit For
        Else
          Me.Add(qtReport)
        End If

      Next

      Return strError
    End Function

#End Region

#Region "Shared functions"
    ''' <summary>
    ''' Builds one list from every "*.ssr" file under the application path's Reports folder;
    ''' strError is ByRef.
    ''' </summary>
    Public Shared Function LoadReports(ByRef strError As String) As VeltaLiaReportList
      Dim listReports As New VeltaLiaReportList
      Dim strFileName As String
      Dim strFiles() As String
      Dim strReportPath As String

      strReportPath = IO.SwFile.ApplicationPathWithTrailingSlash & "Reports"
      strFiles = IO.SwDirectory.DirectoryGetFiles(strReportPath, "*.ssr")
      ' When no file array comes back, an empty list is returned.
      If strFiles Is Nothing = False Then
        For Each strFileName In strFiles
          strError = listReports.LoadFromXml(strFileName)
          If Not strError = String.Empty Then
            ' A failure in any file discards the whole list and returns Nothing, with the message
            ' left in strError.
            Return Nothing
          End If
        Next
      End If

      Return listReports
    End Function

#End Region
  End Class

End Namespace
