' Two tests drive Studio parts tools against the test database on the fixture's UI thread and read
' back what they wrote. The first seeds Pz_Parts and writes both input workbooks into a fresh temp
' folder. It then opens the import form through its menu handler, clicks import and then merge,
' and checks the output text and the rows of Src_TacPricingToolParts and Pz_Parts. The second adds
' a part and a view and writes a labor code workbook. It then runs the category labor report on a
' form that is never shown, checks the CSV, and removes the part and view afterwards.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Applications.Studio
Imports Xunit

''' <summary>
''' Developer > Import TAC Part Data: the pricing tool workbook (Excel stand-in) into Src_TacPricingToolParts, then
''' merged into Pz_Parts with the TAC Parts Ex workbook read as a Jet Excel database; parts named RC-TAC.
''' </summary>
<Collection("Studio")>
Public Class StudioImportTacTests

    Private ReadOnly S As StudioFixture

    Public Sub New(fixture As StudioFixture)
        S = fixture
    End Sub

    <Fact>
    Public Sub ImportTac_ImportsThePricingToolAndMergesNewPartsIntoPzParts()
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlServer", "127.0.0.1")
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlDatabase", "aldenortest")
        Dim cn As SwDbConnection = VeltaLiaPzMgr.PzConnection()
        Dim strError As String = String.Empty
        ' Rows from earlier runs are removed first so the test can be rerun; RC-TAC-2 is seeded
        ' with list price 1 so the merge meets an existing part, while RC-TAC-1 is new.
        cn.ExecuteNonQuery("DELETE FROM Pz_Parts WHERE MfgPartNumber LIKE 'RC-TAC-%'; INSERT INTO Pz_Parts (MfgID, MfgPartNumber, MfgListPrice) VALUES ('RCT', 'RC-TAC-2', 1)", strError)
        Assert.Equal("", strError)

        ' A GUID in N format, 32 hex digits without hyphens, keeps each run's files apart.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "ImportTac-rc-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strDir)
        ' The pricing tool: description, supplier, -, part number, product category, list price; a repeated part and the Summary sheet are left out.
        Dim strPricing As String = Path.Combine(strDir, "Pricing Tool.xls")
        ' Cells are given by row R and column C; the Summary sheet's RC-TAC-9 must not be counted,
        ' and row 4 repeats RC-TAC-1 with another price, which yields "Count: 2" for that part and
        ' 2 parts imported.
        File.WriteAllText(strPricing, "<Workbook><Worksheet Name=""Summary"" Visible=""-1""><Cell R=""2"" C=""4"" T=""String"" V=""RC-TAC-9"" /></Worksheet>" &
            "<Worksheet Name=""Valves"" Visible=""-1"">" &
            "<Cell R=""2"" C=""1"" T=""String"" V=""Ball valve"" /><Cell R=""2"" C=""2"" T=""String"" V=""TAC"" /><Cell R=""2"" C=""4"" T=""String"" V=""RC-TAC-1"" /><Cell R=""2"" C=""5"" T=""String"" V=""Valves"" /><Cell R=""2"" C=""6"" T=""Double"" V=""120.5"" />" &
            "<Cell R=""3"" C=""1"" T=""String"" V=""Globe valve"" /><Cell R=""3"" C=""2"" T=""String"" V=""TAC"" /><Cell R=""3"" C=""4"" T=""String"" V=""RC-TAC-2"" /><Cell R=""3"" C=""5"" T=""String"" V=""Valves"" /><Cell R=""3"" C=""6"" T=""Double"" V=""80"" />" &
            "<Cell R=""4"" C=""1"" T=""String"" V=""Ball valve"" /><Cell R=""4"" C=""4"" T=""String"" V=""RC-TAC-1"" /><Cell R=""4"" C=""5"" T=""String"" V=""Valves"" /><Cell R=""4"" C=""6"" T=""Double"" V=""99"" />" &
            "</Worksheet></Workbook>")
        ' The TAC Parts Ex workbook, a real .xls with its Parts sheet.
        Dim strPartsEx As String = Path.Combine(strDir, "Pz-TacAll-Parts.xls")
        Dim xls As New FlexCel.XlsAdapter.XlsFile()
        ' One sheet, renamed Parts; SetCellValue counts rows and columns from 1, hence the +1 on
        ' the zero-based indices, putting the header in row 1 and RC-TAC-1 in row 2.
        xls.NewFile(1)
        xls.SheetName = "Parts"
        Dim avalues()() As Object = {New Object() {"MfgID", "MfgPartNumber", "Description", "CategoryClass"}, New Object() {"RCT", "RC-TAC-1", "Ball valve, 2-way", "Valve"}}
        For intRow As Integer = 0 To avalues.Length - 1
            For intCol As Integer = 0 To 3
                xls.SetCellValue(intRow + 1, intCol + 1, avalues(intRow)(intCol))
            Next
        Next
        xls.Save(strPartsEx)

        Dim strOutput As String = S.OnUi(Function()
                                             ' The timer matches forms by type name only and is
                                             ' disposed in Finally, so it stops closing message
                                             ' boxes once this call ends.
                                             Dim tmr As New Timer With {.Interval = 300}
                                             ' An error box is answered, so that the test reads the result instead of waiting.
                                             AddHandler tmr.Tick, Sub()
                                                                      For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToList()
                                                                          f.Close()
                                                                      Next
                                                                  End Sub
                                             tmr.Start()
                                             Try
                                                 ' The handler is called by reflection rather than
                                                 ' through Click, so the fixture does not close the
                                                 ' import form; Single then needs exactly one such
                                                 ' form open once the handler returns, so the handler
                                                 ' must show it without blocking.
                                                 GetType(frmStudio).GetMethod("mnuDeveloperPzMgrImportTac_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(S.Studio, New Object() {S.Studio, EventArgs.Empty})
                                                 Using frm As VeltaLiaFormPzMgrImportTac = Application.OpenForms.OfType(Of VeltaLiaFormPzMgrImportTac).Single()
                                                     ' Find searches nested containers too; Single throws
                                                     ' when a name matches no control or several.
                                                     Dim fnFind = Function(strName As String) frm.Controls.Find(strName, True).Single()
                                                     CType(fnFind("fnbTacPricingToolXls"), Aldenor.IO.FileNameBrowser).FileName = strPricing
                                                     CType(fnFind("fnbTacPartsEx"), Aldenor.IO.FileNameBrowser).FileName = strPartsEx
                                                     ' PerformClick runs each handler to its end, so the
                                                     ' import has finished before the merge button is
                                                     ' clicked.
                                                     CType(fnFind("btnTacPricingToolImport"), Button).PerformClick()
                                                     CType(fnFind("btnTacMergeToPzParts"), Button).PerformClick()
                                                     Return fnFind("txtOutput").Text
                                                 End Using
                                             Finally
                                                 tmr.Dispose()
                                             End Try
                                         End Function)
        Assert.Contains("2 parts imported", strOutput)
        Assert.Contains("RC-TAC-1" & vbTab & "Count: 2", strOutput)
        ' Description and ProductCategory come from columns 1 and 5 of the RC-TAC-2 pricing row;
        ' CONCAT lets one scalar check both.
        Assert.Equal("Globe valve|Valves", cn.ExecuteScalarString("SELECT CONCAT(Description, '|', ProductCategory) FROM Src_TacPricingToolParts WHERE PartNumber = 'RC-TAC-2'", strError))
        Dim dt As DataTable = cn.ExecuteDataTable("SELECT MfgPartNumber, MfgID, Description, MfgListPrice, LocaleInTacXls FROM Pz_Parts WHERE MfgPartNumber LIKE 'RC-TAC-%' ORDER BY MfgPartNumber", "Pz_Parts", strError)
        Assert.Equal("", strError)
        ' Rows come back ordered by part number: for RC-TAC-1 the Parts Ex description is checked,
        ' for RC-TAC-2 the list price, so 80 from the pricing tool must have replaced the seeded 1
        ' (CDbl(80).ToString gives "80"); both must have LocaleInTacXls set.
        Assert.Equal("RC-TAC-1|RCT|Ball valve, 2-way|True;RC-TAC-2|RCT|80|True",
                     String.Join(";", dt.Rows.Cast(Of DataRow).Select(Function(r) r("MfgPartNumber").ToString & "|" & r("MfgID").ToString & "|" &
                                                                             If(r("MfgPartNumber").ToString = "RC-TAC-1", r("Description").ToString, CDbl(r("MfgListPrice")).ToString) & "|" & CBool(r("LocaleInTacXls")).ToString)))
    End Sub

    <Fact>
    Public Sub CategoryLaborReport_LeavesOutALaborCodeThatIsNotOneOfTheEight()
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlServer", "127.0.0.1")
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlDatabase", "aldenortest")
        Dim cn As SwDbConnection = VeltaLiaPzMgr.PzConnection()
        Dim strError As String = String.Empty
        ' CREATE VIEW fails when the view already exists, so the Finally below drops it again for
        ' the next run.
        cn.ExecuteNonQuery("INSERT INTO Pz_Parts (MfgID, MfgPartNumber, CategoryClass) VALUES ('RCL', 'RC-LABOR-1', 'RC-LABOR'); CREATE VIEW vw_PzParts_WithSoccLaborRates AS SELECT CategoryClass, MfgPartNumber AS P_PART_NR FROM Pz_Parts", strError)
        Assert.Equal("", strError)
        ' The code map gives task 1 the labor code "eng", which is not "ENG".
        Dim strCodes As String = Path.Combine(Path.GetTempPath(), "LaborCodes-rc-" & Guid.NewGuid.ToString("N") & ".xls")
        Dim xls As New FlexCel.XlsAdapter.XlsFile()
        ' Two sheets: the first, renamed LaborCodes, holds the single code ENG under its header;
        ' setting ActiveSheet to 2 sends the following SheetName and SetCellValue calls to the
        ' second sheet, the map.
        xls.NewFile(2)
        xls.SheetName = "LaborCodes"
        xls.SetCellValue(1, 1, "LaborCode")
        xls.SetCellValue(2, 1, "ENG")
        xls.ActiveSheet = 2
        xls.SheetName = "SoccLaborCodeMap"
        Dim avalues()() As Object = {New Object() {"SoccLaborCode", "LaborCode", "SoccLaborCodeIndex"}, New Object() {"DS", "eng", 1}}
        For intCol As Integer = 0 To 2
            xls.SetCellValue(1, intCol + 1, avalues(0)(intCol))
            xls.SetCellValue(2, intCol + 1, avalues(1)(intCol))
        Next
        xls.Save(strCodes)
        ' The old report is deleted first so a file from an earlier run cannot satisfy the check.
        Dim strReport As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Temp/PartReport.csv"
        File.Delete(strReport)
        Try
            S.OnUi(Function()
                       ' The form is created but never shown; RunCategoryLaborReport is private
                       ' and takes no arguments, and the lambda returns True only because OnUi
                       ' needs a result.
                       Using frm As New VeltaLiaFormPartsDatabaseTest1
                           CType(frm.Controls.Find("fnbCategoryLaborCodes", True).Single(), Aldenor.IO.FileNameBrowser).FileName = strCodes
                           GetType(VeltaLiaFormPartsDatabaseTest1).GetMethod("RunCategoryLaborReport", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, Nothing)
                       End Using
                       Return True
                   End Function)
            Assert.Contains("RC-LABOR,1,Min,", File.ReadAllText(strReport))
        Finally
            ' Cleanup runs even when the report check fails, so the next run can insert the part
            ' and create the view again.
            cn.ExecuteNonQuery("DROP VIEW vw_PzParts_WithSoccLaborRates; DELETE FROM Pz_Parts WHERE MfgPartNumber = 'RC-LABOR-1'", strError)
        End Try
    End Sub
End Class
