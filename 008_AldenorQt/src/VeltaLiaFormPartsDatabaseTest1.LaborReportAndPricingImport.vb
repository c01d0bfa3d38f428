' Produces a labor-hours report per part category, imports a pricing-tool workbook into a staging
' table, and supplies SQL that carries that staging data back into Pz_Parts. The report reads part
' rates from the Pz database and rolls the nineteen P_TASK hour columns into eight labor groups
' using a mapping sheet from a spreadsheet. It writes min, max, average and deviation rows as CSV,
' which is then opened and formatted in Excel. The import fills Src_TacPricingToolParts from every
' worksheet except Summary through a bulk copy. The SQL builders only return text, and the PartUID
' update must run before the list price update, because the latter matches on the PartUID the
' former fills in.
Partial Public Class VeltaLiaFormPartsDatabaseTest1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one CSV report of labor hours per CategoryClass and opens it in Excel. Each step runs
    ''' only when the previous query returned a table, so the first Nothing result skips everything
    ''' after it. errMsg collects the failure text and is shown once, after the hourglass is
    ''' cleared.
    ''' </summary>
    Private Sub RunCategoryLaborReport()
        Dim errMsg As String = String.Empty

        Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
        Dim cn As Data.SwDbConnection = PzConnection()


        '------------------------------------------------------------------------
        ' Establish array of master categories
        Dim categoryList As New VeltaLiaDsPartsCategoryList()
        ' Load the ds with all the possible master categories
        Dim lookupTable As Data.SwLookupTable

        ' Both connections come from PzConnection: cn2 reads the category list and cn reads the
        ' rates view. The distinct, non-empty classes come back sorted, and this same table drives
        ' the report loop later, so report sections appear in this order.
        Dim cn2 As Data.SwDbConnection = PzConnection()
        Dim sql As String = "SELECT DISTINCT CategoryClass FROM Pz_Parts WHERE CategoryClass <> '' ORDER BY CategoryClass"

        Dim dt As DataTable = cn2.ExecuteDataTable(sql, "Parts", errMsg)
        If Not dt Is Nothing Then
            For Each dr As System.Data.DataRow In dt.Rows
                Dim categoryClass As String = Data.SwDataRow.GetStringValue(dr, "CategoryClass", "", "")
                Debug.WriteLine(categoryClass)
                categoryList.GetOrCreateCategory(categoryClass)
            Next
            '------------------------------------------------------------------------


            sql = "SELECT * FROM vw_PzParts_WithSoccLaborRates"
            Dim dtPartRates As DataTable = cn.ExecuteDataTable(sql, "Parts", errMsg)
            If Not dtPartRates Is Nothing Then

                ' Index 0 of both arrays is an empty placeholder so positions line up with 1-based
                ' task numbers. MasterCategories(1..19) name the columns P_TASK1..P_TASK19, and
                ' LaborCategories(1..8) name the eight labor groups those tasks are rolled into.
                Dim MasterCategories() As String = {"", "DS", "DM", "DR", "PS", "PP", "PM", "TS", "TH", "SE", "SM", "EC", "EW", "ED", "ET", "ES", "MP", "MD", "MT", "MS"}
                Dim LaborCategories() As String = {"", "ENG", "SOFT", "GRAPH", "PM", "CTS", "ELEC", "MECH", "PANEL"}


                ' Open the Code Rates Spreadsheet
                Dim cnLaborCodes As New Data.SwDbConnection(Me.fnbCategoryLaborCodes.FileName)

                ' Read the individual category rates
                sql = "SELECT LaborCode FROM [LaborCodes$]"
                ' The spreadsheet chosen in fnbCategoryLaborCodes is queried like a database, with
                ' [Name$] addressing a worksheet. The report goes on only if its LaborCodes sheet
                ' can be read.
                Dim dtLaborCodes As DataTable = cnLaborCodes.ExecuteDataTable(sql, errMsg)
                If Not dtLaborCodes Is Nothing Then
                    ' Read the Soccer Labor Code Mappings
                    sql = "SELECT * FROM [SoccLaborCodeMap$]"
                    Dim dtLaborCodeMap As DataTable = cnLaborCodes.ExecuteDataTable(sql, errMsg)
                    If Not dtLaborCodeMap Is Nothing Then
                        ' The mapping sheet is wrapped in a lookup so each master category code
                        ' can be found by its SoccLaborCode column.
                        lookupTable = New Data.SwLookupTable(dtLaborCodeMap, True)

                        ' Build the mapping between the socc task index and the task index of the labor category
                        Dim laborTaskMap(20) As Integer

                        ' Loop through the master categories and count the number of parts in each category
                        For Each MasterCategory As String In MasterCategories
                            If Not MasterCategory = String.Empty Then
                                Dim LaborCodeMapRow As DataRow = lookupTable.FindRow("SoccLaborCode", MasterCategory, errMsg)
                                If LaborCodeMapRow Is Nothing Then
                                    Continue For
                                End If

                                Dim LaborCode As String = Data.SwDataRow.GetStringValue(LaborCodeMapRow, "LaborCode", "", "")
                                ' For example, if the row for DS had LaborCode ENG and
                                ' SoccLaborCodeIndex 1, laborTaskMap(1) becomes 1, the position of
                                ' ENG, so P_TASK1 hours add to the first labor group.
                                ' SoccLaborCodeIndex must lie within 0 to 20, the bounds of
                                ' laborTaskMap. Stored values always lie between 0 and 8.
                                Dim indexSocc As Integer = Data.SwDataRow.GetIntegerValue(LaborCodeMapRow, "SoccLaborCodeIndex", 0, 0)

                                Dim indexLabor As Integer = Array.IndexOf(Of String)(LaborCategories, LaborCode)
                                ' Tasks with no mapping row keep the default 0, so their hours
                                ' collect in categoryTaskSum(0). That slot is never written out,
                                ' because output loops start at 1. A missing SoccLaborCodeIndex
                                ' also defaults to 0 and only touches that unused slot, as does a
                                ' LaborCode that is not one of the eight (IndexOf gives -1).
                                laborTaskMap(indexSocc) = Math.Max(indexLabor, 0)
                            End If
                        Next


                        '=========================================================================
                        ' Report Output

                        ' Build Header Row
                        Dim sb As New System.Text.StringBuilder()
                        ' Columns are: 1 Category, 2 Count, 3 Function, then 4 blank (the trailing
                        ' comma plus the first task's leading comma). Next come 5 to 12 for the
                        ' eight labor groups, 13 blank from the separator comma, and 14 to 32 for
                        ' the nineteen master tasks. Every data row below keeps this 32-column
                        ' layout, which the Excel formatting at the end relies on.
                        sb.Append("Category,Count,Function,")
                        For i As Integer = 1 To LaborCategories.Length - 1
                            sb.Append(",Task" & i & " (" & LaborCategories(i) & ")")
                        Next
                        sb.Append(",")
                        For i As Integer = 1 To MasterCategories.Length - 1
                            sb.Append(",Task" & i & " (" & MasterCategories(i) & ")")
                        Next
                        sb.AppendLine()

                        ' Initialize task summary arrays
                        Dim taskMin(20) As Double
                        Dim taskMax(20) As Double
                        Dim taskSum(20) As Double
                        Dim taskList(20) As List(Of Double)
                        Dim taskStdDev(20) As Double
                        Dim taskAvg(20) As Double

                        ' The category arrays hold the same statistics for the eight labor groups
                        ' that the task arrays above hold for the nineteen P_TASK columns. Slot 0
                        ' of each is never read.
                        Dim categoryMin(20) As Double
                        Dim categoryMax(20) As Double
                        Dim categorySum(20) As Double
                        Dim categoryList2(20) As List(Of Double)
                        Dim categoryStdDev(20) As Double
                        Dim categoryAvg(20) As Double

                        ' Create the view which we will use to filter the parts for each category
                        Dim dv As New DataView(dtPartRates)

                        ' Write header row and initialize summary data
                        For Each drCategory As DataRow In dt.Rows
                            Dim category As String = Data.SwDataRow.GetStringValue(drCategory, "CategoryClass", "", "")
                            ' Apostrophes are doubled so the class stays a single quoted literal
                            ' in the RowFilter expression; for example, A'B becomes 'A''B'.
                            dv.RowFilter = "CategoryClass = '" & Replace(category, "'", "''") & "'"
                            ' Classes with no rows in the rates view produce no output at all, not
                            ' even a heading row.
                            If Not dv.Count = 0 Then

                                ' Statistics are reset for every category. Min starts at
                                ' Double.MaxValue and Max at Double.MinValue so the first value
                                ' replaces both. These sentinels never reach the output, because
                                ' the summary rows are written only when count is above zero.
                                For i As Integer = 1 To 20
                                    taskMin(i) = Double.MaxValue
                                    taskMax(i) = Double.MinValue
                                    taskSum(i) = 0
                                    taskList(i) = New List(Of Double)
                                    taskStdDev(i) = 0

                                    categoryMin(i) = Double.MaxValue
                                    categoryMax(i) = Double.MinValue
                                    categorySum(i) = 0
                                    categoryList2(i) = New List(Of Double)
                                    categoryStdDev(i) = 0
                                Next


                                ' Gather summary data
                                Dim totalcount As Integer = dv.Count
                                ' totalcount covers every filtered row and is what the Count
                                ' column shows. count includes only rows with a part number and is
                                ' the divisor for the averages. For example, 10 rows of which 2
                                ' lack P_PART_NR show Count 10 but are averaged over 8.
                                Dim count As Integer = 0
                                For Each drv As DataRowView In dv
                                    Dim dr As DataRow = drv.Row
                                    If Data.SwDataRow.GetStringValue(dr, "P_PART_NR", "", "") = String.Empty Then Continue For

                                    ' Recreated for each part; holds that part's hours summed into
                                    ' its labor groups through laborTaskMap.
                                    Dim categoryTaskSum(20) As Double
                                    For i As Integer = 1 To 8
                                        categoryTaskSum(i) = 0
                                    Next

                                    For i As Integer = 1 To 19
                                        ' Each task value feeds the per-task statistics and is
                                        ' also added to its labor group. For example, if
                                        ' laborTaskMap(3) and laborTaskMap(5) are both 2, then
                                        ' P_TASK3 = 1.5 and P_TASK5 = 2.0 give categoryTaskSum(2)
                                        ' = 3.5 for this part. A missing value falls back to the
                                        ' given default 0.
                                        Dim Value As Double = Data.SwDataRow.GetDoubleValue(dr, "P_TASK" & i.ToString(), 0, 0)
                                        taskMin(i) = Math.Min(taskMin(i), Value)
                                        taskMax(i) = Math.Max(taskMax(i), Value)
                                        taskSum(i) += Value
                                        taskList(i).Add(Value)

                                        categoryTaskSum(laborTaskMap(i)) += Value
                                    Next

                                    ' Each part adds one value per labor group, zeros included, so
                                    ' every list ends with exactly count entries and matches the
                                    ' divisor used for the averages.
                                    For i As Integer = 1 To 8
                                        Dim Value As Double = categoryTaskSum(i)
                                        categoryMin(i) = Math.Min(categoryMin(i), Value)
                                        categoryMax(i) = Math.Max(categoryMax(i), Value)
                                        categorySum(i) += Value
                                        categoryList2(i).Add(Value)
                                    Next

                                    count += 1 ' part count
                                Next
                                ' With at least one part number, five rows follow: Min, Max, Avg,
                                ' Std Dev and SD v Avg. Each row repeats the category and
                                ' totalcount, puts labor groups in columns 5 to 12 and puts tasks
                                ' in columns 14 to 32.
                                If count > 0 Then

                                    ' Compute average and std dev
                                    For i As Integer = 1 To 19
                                        taskAvg(i) = taskSum(i) / count
                                        ' The deviation is computed from the collected values
                                        ' together with the mean just calculated, so the mean has
                                        ' to be set first.
                                        taskStdDev(i) = Global.Aldenor.Types.SwDouble.StandardDeviation(taskList(i), taskAvg(i))
                                    Next
                                    For i As Integer = 1 To 8
                                        categoryAvg(i) = categorySum(i) / count
                                        categoryStdDev(i) = Global.Aldenor.Types.SwDouble.StandardDeviation(categoryList2(i), categoryAvg(i))
                                    Next

                                    ' Output summary data
                                    sb.Append(category & "," & totalcount.ToString() & ",Min,")
                                    For i As Integer = 1 To 8
                                        sb.Append("," & Format(categoryMin(i), "0.00"))
                                    Next
                                    sb.Append(",")
                                    For i As Integer = 1 To 19
                                        sb.Append("," & Format(taskMin(i), "0.00"))
                                    Next
                                    sb.AppendLine()
                                    sb.Append(category & "," & totalcount.ToString() & ",Max,")
                                    For i As Integer = 1 To 8
                                        sb.Append("," & Format(categoryMax(i), "0.00"))
                                    Next
                                    sb.Append(",")
                                    For i As Integer = 1 To 19
                                        sb.Append("," & Format(taskMax(i), "0.00"))
                                    Next
                                    sb.AppendLine()
                                    sb.Append(category & "," & totalcount.ToString() & ",Avg,")
                                    For i As Integer = 1 To 8
                                        sb.Append("," & Format(categoryAvg(i), "0.00"))
                                    Next
                                    sb.Append(",")
                                    For i As Integer = 1 To 19
                                        sb.Append("," & Format(taskAvg(i), "0.00"))
                                    Next
                                    sb.AppendLine()
                                    sb.Append(category & "," & totalcount.ToString() & ",Std Dev,")
                                    For i As Integer = 1 To 8
                                        sb.Append("," & Format(categoryStdDev(i), "0.00"))
                                    Next
                                    sb.Append(",")
                                    For i As Integer = 1 To 19
                                        sb.Append("," & Format(taskStdDev(i), "0.00"))
                                    Next
                                    sb.AppendLine()
                                    sb.Append(category & "," & totalcount.ToString() & ",SD v Avg,")
                                    For i As Integer = 1 To 8
                                        ' SD v Avg is the standard deviation divided by the mean;
                                        ' for example, 0.5 / 2.0 prints 0.25. A zero mean leaves
                                        ' the cell empty instead of writing the Infinity or NaN
                                        ' that Double division by zero yields.
                                        If Not categoryAvg(i) = 0 Then
                                            sb.Append("," & Format((categoryStdDev(i) / categoryAvg(i)), "0.00"))
                                        Else
                                            sb.Append(",")
                                        End If
                                    Next
                                    sb.Append(",")
                                    For i As Integer = 1 To 19
                                        If Not taskAvg(i) = 0 Then
                                            sb.Append("," & Format((taskStdDev(i) / taskAvg(i)), "0.00"))
                                        Else
                                            sb.Append(",")
                                        End If
                                    Next
                                    sb.AppendLine()
                                Else
                                    ' When every filtered row lacks a part number, only the
                                    ' category and its row count are written.
                                    sb.AppendLine(category & "," & totalcount.ToString())
                                End If
                                ' A blank line separates each category block.
                                sb.AppendLine()

                                ' Here every row of the filtered view is listed, including rows
                                ' the summary skipped for a missing P_PART_NR. Column 1 stays
                                ' blank so part lines sit beneath their category rows. Columns 2
                                ' to 4 hold part number, MfgID and description, followed by the
                                ' same labor and task columns as the summary.
                                If Me.chkReportIncludeParts.Checked Then
                                    ' Output part data
                                    For Each drv As DataRowView In dv
                                        Dim dr As DataRow = drv.Row

                                        ' Commas in the description become semicolons so it stays
                                        ' one CSV field and the columns after it do not shift.
                                        sb.Append("," & Data.SwDataRow.GetStringValue(dr, "MfgPartNumber", "", "") & "," & Data.SwDataRow.GetStringValue(dr, "MfgID", "", "") & "," & Data.SwDataRow.GetStringValue(dr, "Description", "", "").Replace(",", ";").Replace("""", """"""))

                                        ' Eleven slots are enough because laborTaskMap holds only
                                        ' 0 to 8. Slot 0 again takes unmapped tasks and is not
                                        ' written.
                                        Dim categoryTaskSum(10) As Double
                                        For i As Integer = 1 To 19
                                            Dim Value As Double = Data.SwDataRow.GetDoubleValue(dr, "P_TASK" & i.ToString(), 0, 0)
                                            categoryTaskSum(laborTaskMap(i)) += Value
                                        Next

                                        ' Output category task data
                                        For i As Integer = 1 To 8
                                            sb.Append("," & Format(categoryTaskSum(i), "0.00"))
                                        Next
                                        ' Output individual task data
                                        sb.Append(",")
                                        ' The raw task hours are read again for columns 14 to 32.
                                        For i As Integer = 1 To 19
                                            Dim value As Double = Data.SwDataRow.GetDoubleValue(dr, "P_TASK" & i.ToString(), 0, 0)
                                            sb.Append("," & Format(value, "0.00"))
                                        Next
                                        sb.AppendLine()
                                    Next
                                    sb.AppendLine()
                                End If
                            End If
                        Next

                        ' The finished text is written to Temp\PartReport.csv under the
                        ' application folder and opened as a workbook.
                        Dim wb As Microsoft.Office.Interop.Excel.Workbook = Office.SwExcel.Application.OpenCsvFromString(sb.ToString(), IO.SwFile.ApplicationPathWithTrailingSlash() & "Temp\PartReport.csv", errMsg)
                        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = Office.SwExcel.Workbook.GetActiveWorksheet(wb)
                        Office.SwExcel.Workbook.DeleteDefaultWorksheets(wb)

                        Office.SwExcel.ManualReports.SetPageSetup(ws, Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape)
                        ws.PageSetup.PaperSize = Microsoft.Office.Interop.Excel.XlPaperSize.xlPaperTabloid

                        Office.SwExcel.ManualReports.CsvBoldHeadingRow(ws, 1, True)

                        ' Columns 1 to 32 and 4 to 32 match the 32-column layout built above.
                        Office.SwExcel.Range.AutoFitColumns(ws, 1, 32, 100)
                        Dim rng As Microsoft.Office.Interop.Excel.Range = Office.SwExcel.Range.GetRangeOfColumns(ws, 4, 32)
                        ' The Excel format sections are positive;negative;zero. Values show two
                        ' decimals, negatives appear in parentheses, and zero appears as an empty
                        ' cell.
                        rng.NumberFormat = "0.00;(0.00);"

                        ' Excel is made visible with the workbook left open for the user; nothing
                        ' here closes it.
                        wb.Application.Visible = True
                    End If
                End If
            End If
        End If
        ' Reached on every path that does not throw, so the hourglass is cleared whether the
        ' report ran or a query returned Nothing.
        Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
        If Not errMsg = String.Empty Then MessageBox.Show(errMsg)
    End Sub

    ''' <summary>
    ''' Reads every worksheet except Summary from the chosen pricing workbook into an in-memory
    ''' table and replaces the contents of Src_TacPricingToolParts with it by bulk copy. Duplicate
    ''' part numbers are then listed in the status area. Errors jump to CleanUp, which closes Excel.
    ''' </summary>
    Private Sub btnTacPricingToolImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTacPricingToolImport.Click
        Dim errMsg As String = String.Empty
        Dim sql As String = ""

        Dim cn As Data.SwDbConnection = Me.PzConnection()

        Dim xlsFileName As String = Me.fnbTacPricingToolXls.FileName
        Dim xlWb As Microsoft.Office.Interop.Excel.Workbook = Office.SwExcel.Application.OpenWorkbook(xlsFileName, True, errMsg)

        If Not xlWb Is Nothing Then
            Dim TargetTable As String = "Src_TacPricingToolParts"
            ' The staging table is emptied before any rows are read, so if the bulk copy fails
            ' later the table is left empty.
            sql = "DELETE FROM " & TargetTable
            cn.ExecuteNonQuery(sql, errMsg)
            If Not errMsg = String.Empty Then GoTo CleanUp

            ' Column order here matches the argument order of dt.Rows.Add below.
            Dim dt As New DataTable()
            dt.Columns.Add("PartNumber", GetType(String))
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("ListPrice", GetType(Double))
            dt.Columns.Add("WorksheetName", GetType(String))
            dt.Columns.Add("ProductCategory", GetType(String))
            dt.Columns.Add("Supplier", GetType(String))

            ' Counts occurrences of each part number across all worksheets. The values -B, -C and
            ' -D are seeded with 0, so they count as already seen. Their first occurrence is
            ' therefore treated as a duplicate and skipped unless duplicates are kept, and their
            ' count equals the full number of occurrences. A real part number seen three times
            ' also ends with count 3.
            Dim dupList As New Dictionary(Of String, Integer)
            dupList.Add("-B", 0)
            dupList.Add("-C", 0)
            dupList.Add("-D", 0)

            Dim keepDuplicateParts As Boolean = Me.chkImportTacKeepDuplicateParts.Checked

            ' Holds each part number that repeated, or any seeded value that appeared, in
            ' first-seen order, for the status report.
            Dim actualDupList As New List(Of String)

            Dim worksheetList As List(Of String) = Office.SwExcel.Workbook.GetWorksheetList(xlWb)
            For Each WorksheetName As String In worksheetList
                If WorksheetName = "Summary" Then Continue For
                Dim xlWs As Microsoft.Office.Interop.Excel.Worksheet = Office.SwExcel.Workbook.GetWorksheetByName(xlWb, WorksheetName)
                SetStatusText("Importing from Worksheet '" & WorksheetName & "'", False, False)
                Dim firstRow, lastRow, firstCol, lastCol As Integer
                Office.SwExcel.Worksheet.GetUsedArea(xlWs, firstRow, lastRow, firstCol, lastCol)
                ' The loop index runs from the used area's firstCol to lastCol. It serves both as
                ' the progress bar value and as the first cell coordinate passed to the cell
                ' readers. The fixed second coordinates 1, 2, 4, 5 and 6 select description,
                ' supplier, part number, product category and list price.
                Aldenor.Windows.Forms.SwProgressBar.Reset(Me.pbStatus, lastCol)
                For i As Integer = firstCol To lastCol
                    Me.pbStatus.Value = i
                    ' DoEvents lets the form repaint the progress bar and status text during the
                    ' read.
                    Application.DoEvents()
                    Dim partNumber As String = Office.SwExcel.Cell.GetCellStringValue(xlWs, i, 4).Trim()
                    If partNumber = String.Empty Then Continue For

                    ' A part number is recorded before the category and price checks, so a row
                    ' discarded later still marks it as seen. A valid later row with the same
                    ' number is then treated as a duplicate.
                    If dupList.ContainsKey(partNumber) Then
                        dupList(partNumber) += 1
                        If Not actualDupList.Contains(partNumber) Then actualDupList.Add(partNumber)
                        If Not keepDuplicateParts Then Continue For
                    Else
                        dupList.Add(partNumber, 1)
                    End If
                    ' Discard rows without a PartNumber and ProductCategory
                    Dim productCategory As String = Office.SwExcel.Cell.GetCellStringValue(xlWs, i, 5).Trim()
                    If productCategory = String.Empty Then Continue For

                    Dim description As String = Office.SwExcel.Cell.GetCellStringValue(xlWs, i, 1).Trim()
                    Dim supplier As String = Office.SwExcel.Cell.GetCellStringValue(xlWs, i, 2).Trim()
                    Dim listPrice As Double = Office.SwExcel.Cell.GetCellDoubleValue(xlWs, i, 6)
                    ' Rows whose price is zero or negative are dropped.
                    If listPrice <= 0 Then
                        Continue For
                    End If

                    dt.Rows.Add(partNumber, description, listPrice, WorksheetName, productCategory, supplier)
                Next
            Next

            ' PerformBulkCopy reports failure through its returned text; an empty string means
            ' success.
            errMsg = Data.SwSqlBulkCopy.PerformBulkCopy(dt, cn, TargetTable, Nothing, System.Data.SqlClient.SqlBulkCopyOptions.Default)
            If Not errMsg = String.Empty Then GoTo CleanUp

            SetStatusText(dt.Rows.Count & " parts imported", False, False)
            SetStatusText("Duplicate Parts:", False, False)
            ' Counts come from dupList, so they include the first occurrence; a part seen twice
            ' shows Count: 2.
            For Each dup As String In actualDupList
                SetStatusText("  " & dup & vbTab & "Count: " & dupList(dup).ToString(), False, False)
            Next
            SetStatusText("Done", True, False)
        End If

CleanUp:
        If Not xlWb Is Nothing Then
            ' Alerts are turned off so Quit does not stop to ask about saving the workbook.
            xlWb.Application.DisplayAlerts = False
            xlWb.Application.Quit()
        End If

        ' Runs even when no workbook was opened.
        Office.SwExcel.Application.KillAllDeadInstances()

        ' sql holds the DELETE statement once the workbook has opened, otherwise an empty string,
        ' so the message shows the last statement built.
        If Not errMsg = String.Empty Then MessageBox.Show(Aldenor.Types.SwString.StrSqlErrorMsg("Unable to import parts", errMsg, sql))
    End Sub

    ''' <summary>
    ''' Returns SQL text only and does not run it. The statement sets LocaleInTacXls to 1 on parts
    ''' whose MfgPartNumber appears as a PartNumber in the staging table. The right outer join plus
    ''' the IS NOT NULL test keeps only matching part numbers, so it behaves as an inner join.
    ''' </summary>
    Public Function sql_MarkTacPricingToolPartsInPzParts() As String
        Dim sql As String
        ' NOTE: You must add the Product Category manually to the following files
        '     LaborTacSummaryBySub_Task_v3.xls
        '     Supllemental Price List - CI Request.xls
        '     Supllemental Price List - Engineering Services.xls
        ' then re-save them.  Paste the Product Categories from TacPricingTool-Cut.xls and TacPricingTool-Spreadsheet.xls into these files.
        sql = "UPDATE Pz_Parts " &
            "SET LocaleInTacXls = 1 " &
            "WHERE MfgPartNumber IN " &
            "(SELECT Pz_Parts_1.MfgPartNumber " &
            " FROM Pz_Parts AS Pz_Parts_1 RIGHT OUTER JOIN Src_TacPricingToolParts ON Pz_Parts_1.MfgPartNumber = Src_TacPricingToolParts.PartNumber " &
            " WHERE Pz_Parts_1.MfgPartNumber IS NOT NULL)"
        Return sql
    End Function
    ''' <summary>
    ''' Copies PartUID from Pz_Parts into every staging row by matching PartNumber to MfgPartNumber.
    ''' With no WHERE clause, staging rows without a match get NULL, and SQL Server rejects the
    ''' statement if one PartNumber matches more than one Pz_Parts row. The import builds no PartUID
    ''' column, so this has to run before the list price update.
    ''' </summary>
    Public Function sql_UpdatePartUIDFromPzPartsToTacPricing() As String
        Dim sql As String
        sql = "UPDATE Src_TacPricingToolParts " &
            "SET Src_TacPricingToolParts.PartUID = (SELECT Pz_Parts.PartUID " &
            " FROM Pz_Parts " &
            " WHERE Src_TacPricingToolParts.PartNumber = Pz_Parts.MfgPartNumber)"
        Return sql
    End Function
    ''' <summary>
    ''' Sets MfgListPrice only on Pz_Parts rows whose PartUID appears in the staging table; staging
    ''' rows with a NULL PartUID never satisfy IN. The subquery must yield one price per PartUID, so
    ''' two staging rows sharing a PartUID make the statement fail.
    ''' </summary>
    Public Function sql_UpdateMfgListPriceFromTacPricingToPzParts() As String
        Dim sql As String
        sql = "UPDATE Pz_Parts " &
            "SET Pz_Parts.MfgListPrice = " &
            "(SELECT Src_TacPricingToolParts.ListPrice " &
            "FROM Src_TacPricingToolParts " &
            "WHERE Pz_Parts.PartUID = Src_TacPricingToolParts.PartUID) " &
            "WHERE Pz_Parts.PartUID IN " &
            "(SELECT Src_TacPricingToolParts.PartUID" &
            " FROM Src_TacPricingToolParts) "
        Return sql
    End Function
End Class
