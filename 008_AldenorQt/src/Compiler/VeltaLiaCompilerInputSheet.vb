' Produces an Excel input sheet in two phases around the caller's own row filling.
' PreGenerateInputSheet records the graph node, file name and columns, respects an existing
' managed file unless overwrite is requested, and opens a new workbook with headings.
' PostGenerateInputSheet formats columns down to the last row, sets a landscape print layout,
' names the tab, drops default sheets, saves into the graph node's managed file and shuts Excel
' down. Post relies on the state Pre stores, so Pre must run first on the same instance. A
' dictionary type mapping UNC device nodes to XML elements sits alongside.
Imports Aldenor.Office.SwExcel.ManualReports
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Types
Imports Aldenor.Types
Imports Aldenor.Data
Imports System.Collections.Generic
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Signal

Namespace Compiler
Public Class VeltaLiaCompilerInputSheet

  Public Property QtGraphNode As VeltaLiaGraphNode
  Public Property FileName As String
  Public Property Sheet As Worksheet
  Public Property Columns As ColumnDefinitionList

  Public Function PreGenerateInputSheet(ByVal qtGraphNode As VeltaLiaGraphNode, _
                                        ByVal strFileName As String, _
                                        ByVal listColumns As ColumnDefinitionList, _
                                        ByVal boolOverwriteExisting As Boolean, _
                                        ByRef boolDontCreateSheet As Boolean, _
                                        ByRef strError As String) As Worksheet

    Me.QtGraphNode = qtGraphNode
    Me.FileName = strFileName
    Me.Columns = listColumns
    ' Columns are numbered from 1, matching the heading row written below.
    Columns.SetColumnNumbers(1)

    ' An existing file is brought to its latest version even when it is kept. Without overwrite,
    ' the method sets boolDontCreateSheet and returns Nothing while leaving strError untouched, so
    ' the caller tells this apart from a failure by the flag.
    Dim qtFile As VeltaLiaFileNode = qtGraphNode.FileManager.FindFileByName(strFileName, False)
    If qtFile IsNot Nothing Then
      qtFile.EnsureLatestVersion(String.Empty, True, Nothing, True)
      If Not boolOverwriteExisting Then
        boolDontCreateSheet = True
        Return Nothing
      End If
    End If


    ' When no workbook could be opened, headings are skipped and Nothing is both stored in Sheet
    ' and returned.
    Dim wksht As Worksheet = Aldenor.Office.SwExcel.Application.NewWorkbook(strError, Nothing)
    If wksht IsNot Nothing Then
      SetHeadings(wksht, _
                  listColumns, _
                  1, _
                  True, _
                  15, _
                  True)
    End If

    Sheet = wksht
    Return wksht
  End Function

  Public Function PostGenerateInputSheet(ByVal strTabName As String, _
                                         ByVal intRowEnd As Integer) As String
    Dim strError As String = String.Empty

    SetColumnFormats(Sheet, _
                     Columns, _
                     True, _
                     intRowEnd)

    Dim xlPageSetup As PageSetup

    xlPageSetup = Sheet.PageSetup
    ' Zoom must be False for Excel to honour FitToPages. The print fits one page wide and up to
    ' 100 pages tall.
    With xlPageSetup
      .Orientation = XlPageOrientation.xlLandscape
      .LeftMargin = Sheet.Application.InchesToPoints(0.25)
      .RightMargin = Sheet.Application.InchesToPoints(0.25)
      .PrintGridlines = True
      .CenterHorizontally = True
      .Zoom = False
      .FitToPagesWide = 1
      .FitToPagesTall = 100
    End With
    xlPageSetup = Nothing

    Aldenor.Office.SwExcel.Worksheet.SetWorksheetName(Sheet, _
                                                        strTabName)

    Dim xlWorkbook As Excel.Workbook = Aldenor.Office.SwExcel.Worksheet.GetWorksheetParent(Sheet)
    ' Default sheets are removed only after the generated tab is named, so the generated sheet is
    ' what remains.
    Aldenor.Office.SwExcel.Workbook.DeleteDefaultWorksheets(xlWorkbook)

    Dim strFullFileName As String = QtGraphNode.FileManager.GetNodeManagedFile(FileName, True)
    ' A save error does not stop the cleanup below. It is returned prefixed with the file name,
    ' and an empty string means success.
    strError = Aldenor.Office.SwExcel.Workbook.SaveAs(xlWorkbook, _
                                                        strFullFileName, _
                                                        True, _
                                                        XlFileFormat.xlWorkbookNormal)
    If strError <> String.Empty Then strError = "Unable to save report to file '" & FileName & "': " & strError

    Dim xlApp As Excel.Application
    ' Alerts are turned off before Close so Excel does not prompt, and the application reference
    ' is taken before the workbook closes so it can still be shut down.
    xlWorkbook.Application.DisplayAlerts = False
    xlApp = xlWorkbook.Application
    xlWorkbook.Close()
    Aldenor.Office.SwExcel.Application.ShutdownApplication(xlApp)
    Aldenor.Office.SwExcel.Application.KillAllDeadInstances()

    Return strError
  End Function

End Class

#Region " VeltaLiaXmlElementByUncDictionary "

''' <summary>
''' Maps each UNC device node to one XML element and adds no members of its own.
''' </summary>
Public Class VeltaLiaXmlElementByUncDictionary
  Inherits Dictionary(Of VeltaLiaNiagaraDeviceNode, Global.System.Xml.XmlElement)

End Class

#End Region

End Namespace
