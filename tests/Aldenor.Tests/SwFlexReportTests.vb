' An xlsx template is built with NPOI, SwFlexReport fills it from DataTables, and the result is
' read back with NPOI. Column A of the template marks each row's role: <H> header, <D> detail
' repeated per data row, <F> footer; <Field> cells take values, with <Job> drawn from the
' "_Header" table. The marker column is absent from the output, so every template column moves one
' place left.
Imports System.IO
Imports Aldenor.Data
Imports Aldenor.Office
Imports Aldenor.Office.DseReports
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports Xunit

Public Class SwFlexReportTests
  Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "aldenor-flexreport-" & Guid.NewGuid.ToString("N"))

  <Fact>
  Public Sub TemplateReportFillsDetailRowsAndFooterAggregate()
    Directory.CreateDirectory(strDir)
    Dim strTemplate As String = Path.Combine(strDir, "Parts.xlsx")
    Dim wbTemplate As New XSSFWorkbook()
    Dim sh As ISheet = wbTemplate.CreateSheet("Parts")
    Dim rows As String()() = {({"<H>", "Tag", "Qty", "<Job>"}), ({"<D>", "<Tag>", "<Qty>", ""}), ({"<F>", "Total", "", ""})}
    For intRow As Integer = 0 To 2
      Dim r As IRow = sh.CreateRow(intRow)
      For intCol As Integer = 0 To 3
        If rows(intRow)(intCol) <> "" Then r.CreateCell(intCol).SetCellValue(rows(intRow)(intCol))
      Next
    Next
    sh.GetRow(1).CreateCell(3).SetCellFormula("C2*2")
    ' AGG(C2) in the footer stands for the detail column once all detail rows are written.
    sh.GetRow(2).CreateCell(2).SetCellFormula("SUM(AGG(C2))")
    Using fs As New FileStream(strTemplate, FileMode.Create)
      wbTemplate.Write(fs)
    End Using

    Dim dt As New DataTable
    dt.Columns.Add("Tag") : dt.Columns.Add("Qty", GetType(Integer))
    dt.Rows.Add("V-1", 2) : dt.Rows.Add("V-2", 3) : dt.Rows.Add("V-3", 5)
    Dim dtJob As New DataTable
    dtJob.Columns.Add("Job") : dtJob.Rows.Add("J-77")
    Dim list As New SwReportDataSourceList
    list.AddDataTable("Parts", dt)
    list.AddDataTable("_Header", dtJob)

    Dim strError As String = ""
    Dim boolCanceled As Boolean
    Dim report As New SwFlexReport(strTemplate, list, Nothing)
    Dim fx As FlexCel.XlsAdapter.XlsFile = report.RunReport(DseReportFlags.None, Nothing, Nothing, boolCanceled, strError)
    Assert.Equal("", strError)
    Assert.False(boolCanceled)
    Dim strOut As String = Path.Combine(strDir, "Out.xlsx")
    Assert.Equal("", SwFlexCel.Workbook.SaveAs(fx, strOut))

    Using fs As New FileStream(strOut, FileMode.Open, FileAccess.Read)
      Dim shOut As ISheet = New XSSFWorkbook(fs).GetSheet("Parts")
      ' Output row 0 is the header; the three parts fill rows 1 to 3 and the footer follows on row
      ' 4.
      Assert.Equal("Tag", shOut.GetRow(0).GetCell(0).StringCellValue)
      Assert.Equal("J-77", shOut.GetRow(0).GetCell(2).StringCellValue)
      Assert.Equal("V-3", shOut.GetRow(3).GetCell(0).StringCellValue)
      Assert.Equal(5.0, shOut.GetRow(3).GetCell(1).NumericCellValue)
      ' The detail formula C2*2 follows both shifts, one column left and down to the third data
      ' row, giving B4*2, and the footer aggregate becomes SUM(B2:B4) over the three detail rows.
      Assert.Equal("B4*2", shOut.GetRow(3).GetCell(2).CellFormula)
      Assert.Equal("Total", shOut.GetRow(4).GetCell(0).StringCellValue)
      Assert.Equal("SUM(B2:B4)", shOut.GetRow(4).GetCell(1).CellFormula)
    End Using
    Directory.Delete(strDir, True)
  End Sub
End Class
