' Checks the SQL the accessory part finder builds and the part loading the part property dialogs
' use. The first test sets a class with an apostrophe and a maker, compares the exact queries and
' then clears the maker; the second loads a known part from the project's parts database.
Imports Aldenor.Applications.DesignerSuite
Imports Xunit

Public Class PartFindTests
  <Fact>
  Public Sub AccessoryFinderQueriesOnlyTheClassAndMakerAsked()
    ' The apostrophe in "Damper's" comes out doubled in the WHERE clause as 'Damper''s'.
    Using frm As New frmDsPartFindAccessory With {.AccessoryClass = "Damper's", .AccessoryMfgID = "BEL"}
      Assert.Equal("SELECT qryParts.MfgPartNumber, qryParts.MfgID, qryParts.Description, qryParts.MfgListPrice, qryParts.VendorPrice, qryParts.PDF, " &
                   "qryParts.PdfSubmittal, qryParts.PdfInstall, qryParts.PdfOther, qryParts.IsTopPart, qryParts.IsTestedPart FROM qryParts " &
                   "WHERE VendorPartIsNotForSale = 0 AND IsAccessory = True AND AccessoryClass = 'Damper''s' AND MfgID = 'BEL' ORDER BY qryParts.MfgPartNumber",
                   frm.GetQueryPartsSql(frm.GetQueryPartsInfo()))
      ' With a fixed maker the maker list is that one company.
      Assert.Equal("SELECT PartDbCompanyCode AS MfgID, CompanyName FROM Companies WHERE PartDbCompanyCode = 'BEL'", frm.GetManufacturerListboxQuery())
      ' With an empty maker the MfgID condition is left out of the parts query, and the maker list
      ' groups all makers found in Parts.
      frm.AccessoryMfgID = ""
      Assert.DoesNotContain("MfgID = ", frm.GetQueryPartsSql(frm.GetQueryPartsInfo()))
      Assert.Contains("GROUP BY [Parts].MfgID", frm.GetManufacturerListboxQuery())
    End Using
  End Sub

  <Fact>
  Public Sub PartPropertiesLoadThePartOfTheShapesPartsDatabase()
    ' The part properties dialogs load a shape's part by its number, maker and parts database.
    Dim ds As DsStart = DsStart.Open("loadpart")
    ' The part is found by its number, its maker code and the name of its parts database.
    Dim part As PartsDbPart = ds.Globals.Application.PartsDb.LoadPart("TS-100", "ACME", "Standard")
    Assert.NotNull(part)
    Assert.Equal("Duct temp sensor", part.DescriptionShort)
  End Sub
End Class
