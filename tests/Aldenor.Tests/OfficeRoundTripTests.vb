' Checks the Office helpers by round trip: each test writes through a helper, then reads the
' result back and compares it. The helpers cover Visio shapes and cells over COM, Excel workbooks
' built from a DataTable, a template-driven report, Visio package XML, a mail draft, and Word
' paragraphs held in memory. The strBase prefix keeps each test's files apart, and the tests that
' write files under it delete them at the end. The COM tests finish by shutting their application
' down.
Imports System.IO
Imports Aldenor.Office
Imports Microsoft.Office.Interop
Imports Xunit

Public Class OfficeRoundTripTests
  ''' <summary>
  ''' xUnit builds a new class instance for each test, so each test gets its own Guid-based prefix
  ''' under the temp folder, and tests running side by side cannot overwrite each other's files.
  ''' </summary>
  Private ReadOnly strBase As String = Path.Combine(Path.GetTempPath(), "aldenor-office-" & Guid.NewGuid.ToString("N"))

  <Fact>
  Public Sub DrawingShapesAndCellsReadBackAfterReopen()
    Dim visApp As New Visio.Application
    Dim visDoc As Visio.Document = visApp.Documents.Add("")
    Dim visPage As Visio.Page = SwVisioDocument.GetActivePage(visDoc)
    SwVisioPage.SetPageName(visPage, "Plan")
    Dim shp As Visio.Shape = visPage.DrawRectangle(1, 1, 3, 2)
    shp.Name = "Valve1"
    Assert.True(SwVisioShape.SetCellStringValue(shp, "Prop.Tag", "V-101"))
    Assert.True(SwVisioShape.SetCellDoubleValue(shp, "User.Flow", 2.5))
    Assert.True(SwVisioShape.SetShapeWidth(shp, 4))
    ' Setting the text twice checks that the second value replaces the first instead of being
    ' appended to it, and that embedded double quotes come back unescaped.
    Assert.True(SwVisioShape.SetText(shp, "old"))
    Assert.True(SwVisioShape.SetText(shp, "V-101 ""main"""))
    ' SaveAs reports failure as a message string, and an empty string means the save worked.
    Assert.Equal("", SwVisioDocument.SaveAs(visDoc, strBase & ".vsd"))
    SwVisioDocument.Close(visDoc)
    ' The variable is Nothing after the call, so Close must take the document ByRef and clear the
    ' caller's reference.
    Assert.Null(visDoc)

    Dim strError As String = ""
    visDoc = SwVisioApplication.OpenDrawing(strBase & ".vsd", False, strError)
    Assert.Equal("", strError)
    Assert.False(SwVisioDocument.GetApplication(visDoc).Visible)
    ' The page and shape are looked up as "plan" and "VALVE1" after being created as "Plan" and
    ' "Valve1", so both lookups must ignore case.
    shp = SwVisioPage.FindShapeByName(SwVisioDocument.FindPageByName(visDoc, "plan"), "VALVE1")
    Assert.Equal("V-101", SwVisioShape.GetCellStringValue(shp, "Prop.Tag"))
    Assert.Equal(2.5, SwVisioShape.GetCellDoubleValue(shp, "User.Flow"))
    Assert.Equal(4.0, SwVisioShape.GetShapeWidth(shp))
    ' A missing cell reads back as an empty string instead of throwing, and only CellExists can
    ' tell it apart from a cell that is present but empty.
    Assert.Equal("", SwVisioShape.GetCellStringValue(shp, "Prop.Missing"))
    Assert.False(SwVisioShape.CellExists(shp, "Prop.Missing"))
    Assert.Equal("V-101 ""main""", shp.Characters.Text)
    SwVisioApplication.Shutdown(visDoc)
    File.Delete(strBase & ".vsd")
  End Sub

  <Fact>
  Public Sub TextMarginsAreSetAsLengths()
    Dim visApp As New Visio.Application
    Dim visDoc As Visio.Document = visApp.Documents.Add("")
    Dim shp As Visio.Shape = SwVisioDocument.GetActivePage(visDoc).DrawRectangle(1, 1, 3, 2)
    ' A margin of 2 has to come back as the formula "=2 pt", so the value is stored as a length
    ' with a unit and not as a bare number in the drawing's units.
    SwVisioShape.SetTextMargins(shp, 2)
    Assert.Equal("=2 pt", SwVisioShape.GetCellFormula(shp, "LeftMargin"))
    Assert.Equal("=2 pt", SwVisioShape.GetCellFormula(shp, "BottomMargin"))
    SwVisioApplication.Shutdown(visDoc)
  End Sub

  <Fact>
  Public Sub WorksheetCellsReadBackAfterReopen()
    Dim dt As New DataTable
    ' Qty is typed Integer, and the second row leaves it DBNull to test how an empty numeric cell
    ' survives the trip.
    dt.Columns.Add("Tag") : dt.Columns.Add("Qty", GetType(Integer))
    dt.Rows.Add("V-101", 2) : dt.Rows.Add("V-102", DBNull.Value)
    Dim strError As String = ""
    ' The headers take row 1 of the Valves sheet, so the first record is in row 2, which the reads
    ' below rely on.
    Dim xlBook As Excel.Workbook = SwExcel.Application.OpenWorkbookFromDataTable(dt, strBase & ".xls", "Valves", False, strError)
    Assert.Equal("", strError)
    SwExcel.Workbook.CloseWorkbook(xlBook)

    xlBook = SwExcel.Application.OpenWorkbook(strBase & ".xlsx", True, strError)
    Assert.Equal("", strError)
    Dim xlSheet As Excel.Worksheet = SwExcel.Workbook.GetWorksheetByName(xlBook, "Valves")
    Assert.Equal("V-101", SwExcel.Cell.GetCellStringValue(xlSheet, 2, 1))
    Assert.Equal(2, SwExcel.Cell.GetCellIntegerValue(xlSheet, 2, 2))
    ' ToDataTable takes the column names from row 1, and the DBNull Qty of the second record comes
    ' back as an empty string, so this column holds text and not the original Integer type.
    Dim dtBack As DataTable = SwExcel.Table.ToDataTable(xlSheet)
    Assert.Equal({"Tag", "Qty"}, dtBack.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
    Assert.Equal("V-102", dtBack.Rows(1)("Tag"))
    Assert.Equal("", dtBack.Rows(1)("Qty"))
    SwExcel.Application.ShutdownApplication(xlBook.Application)
    File.Delete(strBase & ".xlsx")
  End Sub

  <Fact>
  Public Sub ReportFromTemplateWithFieldsOnFirstRowFillsOneRowPerRecord()
    ' The template is a one-line CSV whose cells name fields in angle brackets. With the fields on
    ' the first row, the report fills one row per record starting at row 1, so the two records
    ' land in rows 1 and 2.
    File.WriteAllText(strBase & ".csv", "<Tag>,<Qty>" & vbCrLf)
    Dim dt As New DataTable
    dt.Columns.Add("Tag") : dt.Columns.Add("Qty", GetType(Integer))
    dt.Rows.Add("V-101", 2) : dt.Rows.Add("V-102", 3)
    Dim xlBook As Excel.Workbook = New DseReports.DseReport(strBase & ".csv", dt).RunReport(DseReports.DseReportFlags.None)
    Dim xlSheet As Excel.Worksheet = SwExcel.Workbook.GetActiveWorksheet(xlBook)
    Assert.Equal("V-101", SwExcel.Cell.GetCellStringValue(xlSheet, 1, 1))
    Assert.Equal("V-102", SwExcel.Cell.GetCellStringValue(xlSheet, 2, 1))
    Assert.Equal(3, SwExcel.Cell.GetCellIntegerValue(xlSheet, 2, 2))
    SwExcel.Application.ShutdownApplication(xlBook.Application)
    File.Delete(strBase & ".csv")
  End Sub

  <Fact>
  Public Sub DrawingXmlCellKeepsNumbersAndNewTextUnderCommaCulture()
    ' The cell wraps a bare XElement, so it is tested without any package or file behind it.
    Dim cell As New SwFlexVisioCell(New XElement("Cell"))
    Dim saved As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
    Try
      ' German culture uses a comma as the decimal separator, so a culture-sensitive conversion
      ' would give "2,5". The asserts require the invariant "2.5" for both the write and the read.
      System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("de-DE")
      cell.SetDouble(2.5)
      Assert.Equal("2.5", cell.Value)
      Assert.Equal(2.5, cell.GetDouble())
    Finally
      ' The culture is restored in Finally so that a failing assert cannot leave later tests
      ' running under German culture.
      System.Globalization.CultureInfo.CurrentCulture = saved
    End Try
    ' As with the Visio shape, the second SetString must replace the first, and the line feed
    ' inside the text must survive.
    cell.SetString("old")
    cell.SetString("V-101" & vbLf & "main")
    Assert.Equal("V-101" & vbLf & "main", cell.GetString())
  End Sub

  <Fact>
  Public Sub PageContentsCopiedFromAnotherDrawingKeepTheTargetPagesOwnImage()
    Dim schema As New SwFlexVisioSchema2013
    ' Builds a minimal .vsdx package with a document part and its root relationship. It then adds
    ' one page through the library, an image part, and a shape whose Rel points at that image
    ' through relationship rId1. Source and target are built the same way, so both hold an image
    ' part named image1.png.
    Dim newPage = Function(strPath As String)
                    Using pkg As Packaging.Package = Packaging.Package.Open(strPath, FileMode.Create)
                      Dim partDoc As Packaging.PackagePart = pkg.CreatePart(New Uri("/visio/document.xml", UriKind.Relative), "application/vnd.ms-visio.drawing.main+xml")
                      SwFlexVisio.SaveXDocumentToPart(partDoc, New XDocument(New XElement(schema.VisioSchemaMain + "VisioDocument")))
                      pkg.CreateRelationship(partDoc.Uri, Packaging.TargetMode.Internal, schema.VisioRelationshipDocument)
                    End Using
                    Dim page As SwFlexVisioPage = SwFlexVisioFile.OpenForWriting(strPath, "").Document.AddNewPage()
                    page.ParentDocument.ParentFile.FilePackage.CreatePart(New Uri("/visio/media/image1.png", UriKind.Relative), "image/png")
                    page.Part.CreateRelationship(New Uri("../media/image1.png", UriKind.Relative), Packaging.TargetMode.Internal, schema.VisioRelationshipImage, "rId1")
                    page.LoadXmlFromPart()
                    page.Xml.Root.Add(New XElement(schema.VisioSchemaMain + "Shapes", New XElement(schema.VisioSchemaMain + "Shape", New XAttribute("ID", 1), New XElement(schema.VisioSchemaMain + "Rel", New XAttribute(schema.VisioSchemaRelationships + "id", "rId1")))))
                    Return page
                  End Function
    Dim pageTarget As SwFlexVisioPage = newPage(strBase & "-target.vsdx"), pageSource As SwFlexVisioPage = newPage(strBase & "-source.vsdx")
    ' Copying the source page into the target must bring its image along. The target already has
    ' an image1.png, so the copied image is expected under the new name image1_1.png, and the
    ' target's own shape keeps its relative link.
    pageTarget.ParentDocument.CopyContentsOfExternalPage(pageTarget, pageSource)
    ' Follows each Rel element, in document order, to the target URI of the relationship it names,
    ' which shows the image each shape now points at.
    Dim lstImages As List(Of String) = pageTarget.Xml.Descendants(schema.VisioSchemaMain + "Rel").Select(Function(x) pageTarget.Part.GetRelationship(x.Attribute(schema.VisioSchemaRelationships + "id").Value).TargetUri.OriginalString).ToList()
    Assert.Equal({"../media/image1.png", "/visio/media/image1_1.png"}, lstImages)
    pageTarget.ParentDocument.ParentFile.Close() : pageSource.ParentDocument.ParentFile.Close()
    File.Delete(strBase & "-target.vsdx") : File.Delete(strBase & "-source.vsdx")
  End Sub

  <Fact>
  Public Sub MailDraftTakesTemplateValuesLiterally()
    ' The variable starts non-empty, so the later assert shows that CreateEmail clears the error
    ' text on success instead of leaving the old value.
    Dim strError As String = "earlier error"
    ' The value "$0.99" contains a dollar sign followed by a digit, which a regex-based
    ' substitution could treat as a group reference. The assert expects the value to appear
    ' exactly as given.
    SwEmail.CreateEmail({"a@example.com"}, "Quote", "Total: {{Price}}", New String() {}, strError, dictTemplate:=New Dictionary(Of String, Object) From {{"Price", "$0.99"}})
    Assert.Equal("", strError)
    ' Max over the file paths picks the .eml whose path sorts last in the temp Outlook folder.
    Dim strEml As String = File.ReadAllText(Directory.GetFiles(Path.Combine(Path.GetTempPath(), "Outlook"), "*.eml").Max())
    Assert.EndsWith("Total: $0.99", strEml)
  End Sub

  <Fact>
  Public Sub WordDocumentAppendsTheParagraphsOfAnotherOpenDocument()
    ' Each document lives in a MemoryStream, so the append is tested without touching disk.
    Dim newDoc = Function(strText As String)
                   Dim wd = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Create(New MemoryStream, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
                   wd.AddMainDocumentPart().Document = New DocumentFormat.OpenXml.Wordprocessing.Document(New DocumentFormat.OpenXml.Wordprocessing.Body(New SwFlexWordParagraph(strText).Paragraph))
                   Return New SwFlexWordDocument(wd)
                 End Function
    Dim docMain As SwFlexWordDocument = newDoc("Valves"), docOther As SwFlexWordDocument = newDoc("Pumps")
    Dim strError As String = ""
    ' Appending copies the other document's paragraphs without moving them: the main document ends
    ' as Valves then Pumps, and the other still holds its single paragraph.
    docMain.AppendFile(docOther, strError)
    Assert.Equal("", strError)
    Assert.Equal({"Valves", "Pumps"}, docMain.Paragraphs.Select(Function(p) p.Paragraph.InnerText).ToArray())
    Assert.Equal("Pumps", docOther.Paragraphs.Single.Paragraph.InnerText)
  End Sub

  ''' <summary>
  ''' With an empty parameter set, text that no value replaces is kept. A lone "&lt;" is not taken
  ''' as the start of a field, and in "&lt;*Name&gt;" only the asterisk is dropped while the
  ''' brackets stay.
  ''' </summary>
  <Theory>
  <InlineData("Total < 5 units", "Total < 5 units")>
  <InlineData("Dear <*Name>,", "Dear <Name>,")>
  Public Sub WordParagraphKeepsTextThatNoValueReplaces(strText As String, strExpected As String)
    Dim p As New SwFlexWordParagraph(strText)
    p.ReplaceParametersInParagraph(New SwFlexWordParameters, Nothing)
    Assert.Equal(strExpected, p.Paragraph.InnerText)
  End Sub
End Class
