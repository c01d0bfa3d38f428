' Workbooks built through the SwFlexCel wrappers are saved and then opened with NPOI as an
' independent reader, and read back through SwFlexCel into a DataTable and a CSV file. SwFlexCel
' rows and columns count from 1 while NPOI counts from 0, so cell (2, 1) is GetRow(1).GetCell(0).
Imports System.IO
Imports Aldenor.Office
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports Xunit

Public Class SwFlexCelTests
  Private ReadOnly strFile As String = Path.Combine(Path.GetTempPath(), "aldenor-flexcel-" & Guid.NewGuid.ToString("N") & ".xlsx")

  <Fact>
  Public Sub WorkbookWrittenOpensInNpoiAndReadsBack()
    Dim strError As String = ""
    Dim fx As FlexCel.XlsAdapter.XlsFile = SwFlexCel.Application.NewWorkbook(strError)
    Assert.Equal("", strError)
    SwFlexCel.Cell.SetCellValue(fx, 1, 1, "Tag")
    SwFlexCel.Cell.SetCellValue(fx, 1, 2, "Qty")
    SwFlexCel.Cell.SetCellValue(fx, 2, 1, "V-101")
    SwFlexCel.Cell.SetCellValueForObject(fx, 2, 2, 12.5)
    SwFlexCel.Cell.SetCellValueForObject(fx, 3, 2, DBNull.Value)
    ' Characters not allowed in sheet names are swapped, / to - and brackets to parentheses, and
    ' the cleaned name is returned.
    Assert.Equal("Valves-(2)", SwFlexCel.Worksheet.SetWorksheetName(fx, "Valves/[2]"))
    Assert.Equal("", SwFlexCel.Workbook.SaveAs(fx, strFile))

    Using fs As New FileStream(strFile, FileMode.Open, FileAccess.Read)
      Dim wb As New XSSFWorkbook(fs)
      Dim sh As ISheet = wb.GetSheet("Valves-(2)")
      Assert.Equal("V-101", sh.GetRow(1).GetCell(0).StringCellValue)
      Assert.Equal(12.5, sh.GetRow(1).GetCell(1).NumericCellValue)
      ' A DBNull value leaves no cell at all; ?. covers a row that was never created.
      Assert.Null(sh.GetRow(2)?.GetCell(1))
    End Using

    ' Read back, the first row supplies the column names and 12.5 arrives as the text "12.5".
    Dim dt As DataTable = SwFlexCel.Table.ToDataTable(SwFlexCel.Application.OpenWorkbook(strFile, True, strError))
    Assert.Equal("", strError)
    Assert.Equal("V-101", dt.Rows(0)("Tag"))
    Assert.Equal("12.5", dt.Rows(0)("Qty"))
    File.Delete(strFile)
  End Sub

  <Fact>
  Public Sub WorksheetSavedToCsvHoldsItsCells()
    Dim strError As String = ""
    Dim fx As FlexCel.XlsAdapter.XlsFile = SwFlexCel.Application.NewWorkbook(strError)
    SwFlexCel.Cell.SetCellValue(fx, 1, 1, "Tag")
    SwFlexCel.Cell.SetCellValue(fx, 2, 1, "V-101")
    Dim strCsv As String = Path.ChangeExtension(strFile, ".csv")
    SwFlexCel.Worksheet.SaveWorksheetToCSV(fx, strCsv)
    Assert.Equal({"Tag", "V-101"}, File.ReadAllLines(strCsv))
    File.Delete(strCsv)
  End Sub

  <Fact>
  Public Sub DuplicatedWorksheetKeepsTheActiveSheetsCells()
    Dim strError As String = ""
    Dim fx As FlexCel.XlsAdapter.XlsFile = SwFlexCel.Application.NewWorkbook(strError)
    SwFlexCel.Cell.SetCellValue(fx, 1, 1, "V-101")
    SwFlexCel.Worksheet.DuplicateWorksheet(fx, "Copy")
    ' The duplicate becomes the active sheet and carries the cells of the sheet it was copied
    ' from.
    Assert.Equal("Copy", fx.SheetName)
    Assert.Equal("V-101", SwFlexCel.Cell.GetCellStringValue(fx, 1, 1))
  End Sub
End Class
