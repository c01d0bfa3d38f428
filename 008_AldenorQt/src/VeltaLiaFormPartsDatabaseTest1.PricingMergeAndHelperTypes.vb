' Merges parts from a TAC pricing list into Pz_Parts. A button handler runs a fixed sequence of
' SQL updates, reads the pricing rows that still lack a PartUID and fills them in from an
' extended-parts spreadsheet. It then bulk-inserts them under their own import source and finally
' copies list prices across. All steps share one connection, one error string and one SQL string,
' so whichever step fails last is what gets reported. Two nested helper types follow: one tracks a
' column span, the other holds parallel text and code arrays for valve descriptions.
Imports VB = Microsoft.VisualBasic
Imports System
Imports Resources
Imports System.Runtime.InteropServices
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Diagnostics
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Variant
Imports Aldenor.Qt.Pz


Partial Public Class VeltaLiaFormPartsDatabaseTest1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Step order matters: the unmatched-parts query keeps only rows whose PartUID is still NULL,
    ''' so it must run after the earlier PartUID update, and the price update runs last so the
    ''' freshly inserted rows exist when it executes.
    ''' </summary>
    Private Sub btnTacMergeToPzParts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTacMergeToPzParts.Click
        Dim cnPz, cnTacPartsEx As SwDbConnection
        Dim dtParts, dtTacParts, dtTacPartsEx As DataTable
        Dim intImportSourceID, intRecords As Integer
        Dim colMappings As SwDataTableColumnMappingList
        Dim lkpTacPartsEx As SwLookupTable
        Dim strSql As String
        Dim strError As String = String.Empty
        Dim strImportSource As String
        Dim drNew, drFound As DataRow
        Dim strPartNumber, strDescription As String

        strSql = String.Empty
        intRecords = 0
        cnPz = PzConnection()

        ' The Do ... Loop While False body runs exactly once; each Exit Do skips the remaining
        ' steps and falls through to the cleanup and error message below.
        Do
            SetStatusText("Set the LocaleInTacXls flag for the parts already in Pz_Parts", False, False)
            strSql = sql_MarkTacPricingToolPartsInPzParts()
            intRecords = cnPz.ExecuteNonQuery(strSql, strError)
            ' Failure of a non-query step is detected only by strError becoming non-empty; the
            ' record count is just shown as status.
            If strError <> String.Empty Then Exit Do
            SetStatusText(CStr(intRecords) & " records updated", False, False)

            SetStatusText("Set the PartUID back in TacPricingTool parts", False, False)
            strSql = sql_UpdatePartUIDFromPzPartsToTacPricing()
            intRecords = cnPz.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then Exit Do
            SetStatusText(CStr(intRecords) & " records updated", False, False)

            SetStatusText("Get the list of parts only in TAC pricing list", False, False)
            strSql = "SELECT * FROM Src_TacPricingToolParts WHERE PartUID IS NULL"
            dtTacParts = cnPz.ExecuteDataTable(strSql, strError)
            ' Table reads signal failure by returning Nothing, so this check tests the result
            ' instead of strError.
            If dtTacParts Is Nothing Then Exit Do
            SetStatusText(CStr(dtTacParts.Rows.Count) & " records found", False, False)

            SetStatusText("Get the TAC Parts Extended spreadsheet", False, False)
            strSql = "SELECT * FROM [Parts$] WHERE MfgPartNumber <> ''"
            ' A separate connection is opened on the spreadsheet file picked in fnbTacPartsEx, and
            ' [Parts$] addresses its Parts worksheet.
            cnTacPartsEx = New SwDbConnection(fnbTacPartsEx.FileName)
            dtTacPartsEx = cnTacPartsEx.ExecuteDataTable(strSql, strError)
            If dtTacPartsEx Is Nothing Then Exit Do
            SetStatusText(CStr(dtTacPartsEx.Rows.Count) & " records found", False, False)
            ' Building the lookup once lets the per-part loop below call FindRow repeatedly
            ' without re-querying the spreadsheet.
            lkpTacPartsEx = New SwLookupTable(dtTacPartsEx, True)

            strImportSource = "TacPricingTool.xls"
            intImportSourceID = VeltaLiaPzDataTables.Pz_Schema_ImportSources.GetImportSourceID(PzConnection(), strImportSource, strError)
            ' An ID of zero is treated as failure and stops the import before anything is deleted.
            If intImportSourceID = 0 Then Exit Do

            SetStatusText("Removing Old Records...", False, False)
            ' Rows tagged with this import source are deleted before the insert, so a rerun
            ' replaces the earlier batch instead of adding a second copy.
            strError = VeltaLiaPzDataTables.DeleteRecordsByImportSourceID(PzConnection(), intImportSourceID)
            If strError <> String.Empty Then Exit Do

            dtParts = VeltaLiaPzDataTables.Pz_Parts.GetEmptyDataTable()
            SetStatusText("Creating Memory table of TAC parts...", False, False)
            For Each drTac As DataRow In dtTacParts.Rows
                ' A missing or null PartNumber yields an empty string, which is still inserted as
                ' the part number.
                strPartNumber = SwDataRow.GetStringValue(drTac, "PartNumber", "", "")
                drNew = dtParts.NewRow()
                drNew("MfgPartNumber") = strPartNumber
                drNew("ImportSourceID") = intImportSourceID
                drNew("LocaleInDs8") = False
                drNew("LocaleInTacXls") = True
                drNew("DatabaseName") = "IXVOTO"
                ' Parts not found in the spreadsheet keep only the five base columns set above,
                ' and their description, MfgID and CategoryClass are left unassigned.
                drFound = lkpTacPartsEx.FindRow("MfgPartNumber", strPartNumber, strError)
                If Not drFound Is Nothing Then
                    strDescription = SwDataRow.GetStringValue(drFound, "Description", "", "")
                    ' The same text feeds both columns with different length caps, e.g. a
                    ' 45-character description is kept whole here but cut to its first 30
                    ' characters in DescriptionShort.
                    drNew("Description") = SwString.StrLeft(strDescription, 60)
                    drNew("DescriptionShort") = SwString.StrLeft(strDescription, 30)
                    drNew("MfgID") = SwDataRow.GetStringValue(drFound, "MfgID", "", "")
                    drNew("CategoryClass") = SwDataRow.GetStringValue(drFound, "CategoryClass", "", "")
                End If
                dtParts.Rows.Add(drNew)
            Next

            ' Only the listed columns are mapped, so the bulk copy writes exactly the fields
            ' assigned in the loop and leaves every other Pz_Parts column to the database.
            colMappings = New SwDataTableColumnMappingList()
            With colMappings
                .AddColumns(New String() {"DatabaseName", "ImportSourceID", "LocaleInDs8", "LocaleInTacXls", "CategoryClass", "MfgID", "MfgPartNumber", "Description", "DescriptionShort"})
            End With

            SetStatusText("Bulk Inserting " & CStr(dtParts.Rows.Count) & " Parts...", False, False)
            strError = SwSqlBulkCopy.PerformBulkCopy(dtParts, PzConnection(), "Pz_Parts", colMappings, System.Data.SqlClient.SqlBulkCopyOptions.Default)
            If strError <> String.Empty Then Exit Do

            SetStatusText("Update the MfgListPrice from TacPricingTool to Pz_Parts", False, False)
            strSql = sql_UpdateMfgListPriceFromTacPricingToPzParts()
            intRecords = cnPz.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then Exit Do
            SetStatusText(CStr(intRecords) & " records updated", False, False)

            SetStatusText("Done", True, False)
        Loop While False

        ' This cleanup sits after the loop so it runs on success and on every early exit alike.
        SwExcel.Application.KillAllDeadInstances()
        ' strSql still holds the last query built, so a failure in a step that builds no SQL, such
        ' as the bulk copy, is reported alongside the previous step's query.
        If strError <> String.Empty Then MessageBox.Show(SwString.StrSqlErrorMsg("Unable to import parts", strError, strSql))
    End Sub

    ''' <summary>
    ''' Tracks the smallest and largest column numbers seen, with 0 in either field meaning not yet
    ''' set.
    ''' </summary>
    Private Class ImportFromExcel_ColumnRange
        Public ColumnMin As Integer
        Public ColumnMax As Integer

        Public Sub AddColumnToRange(ByVal intColumnNumber As Integer)
            ' Trace from 0/0: adding 5 sets Min=5 and Max=5, adding 3 lowers Min to 3, and adding
            ' 9 raises Max to 9. Adding 0 would set Min back to 0, which reads as unset.
            If Not (intColumnNumber >= ColumnMin AndAlso ColumnMin <> 0) Then ColumnMin = intColumnNumber
            If Not (intColumnNumber <= ColumnMax AndAlso ColumnMax <> 0) Then ColumnMax = intColumnNumber
        End Sub
    End Class

    ''' <summary>
    ''' Holds display-text arrays alongside single-letter code arrays; several pairs have matching
    ''' lengths (pattern 10/10, style 5/5, connection 10/10, English size 27/27), so one index can
    ''' select both the text and its code.
    ''' </summary>
    Private Class GenerateValvePartDescriptionLists
        Public strBodySizeEnglish As String()
        Public strBodySizeMetric As String()
        Public strPattern As String()
        Public strBodyStyle As String()
        Public strBodyRating As String()
        Public strConnection As String()
        Public strSoccValveBodyPattern As String()
        Public strSoccValveBodyStyle As String()
        Public strSoccValveBodyConnection As String()
        Public strSoccValveBodyMaterial As String()
        Public strSoccValveBodyRating As String()
        Public strSoccValveBodySize As String()
        Public strSoccValveBodyFlowCharacteristics As String()
        Public strProductLines30 As String()
        Public strProductLines60 As String()
        Public strSoccActuatorType As String()
        Public strSoccActuatorStrokeMovement As String()
        Public strSoccActuatorPositionFeedback As String()
        Public strSoccActuatorAuxSwitches As String()
        Public strSoccValveAssemblyFailSafePosition As String()

        Public Sub New()
            ' Index 0 of each text array is an empty string, while the matching code arrays hold
            ' "A" at index 0.
            strBodySizeEnglish = New String() {"", "3/8""", "1/2""", "5/8""", "3/4""", "1""", "1-1/4""", "1-1/2""", "2""", "2-1/2""", "3""", "3-1/2""", "4""", "5""", "6""", "8""", "10""", "12""", "14""", "16""", "18""", "20""", "22""", "24""", "26""", "28""", "30"""}
            strBodySizeMetric = New String() {"", "10MM", "15MM", "17MM", "20MM", "25MM", "32MM", "40MM", "50MM", "65MM", "75MM", "85MM", "100MM", "125MM", "150MM", "200MM", "250MM", "300MM", "350MM", "400MM+"}
            strPattern = New String() {"", "2W STR", "2W ANG", "2W BFY", "3W MIX", "3W DIV", "3W BFY", "3W SEQ", "4 PORT", "3W M/D"}
            strBodyStyle = New String() {"", "GLOB", "BALL", "BFLY", "ZONE"}
            strBodyRating = New String() {"", "ANSI 125", "ANSI 150", "ANSI 250", "ANSI 300", "200 PSI", "300 PSI", "400 PSI", "600 PSI", "360 PSI", "PN 16", "285 PSI", "725 PSI"}
            strConnection = New String() {"", "SCREW", "FLANG", "UNION", "FLARE", "SOLDR", "WAFER", "COMPR", "LUG", "UN/SW"}
            strSoccValveBodyPattern = New String() {"A", "B", "C", "A", "D", "E", "A", "J", "I", "D"}
            strSoccValveBodyStyle = New String() {"A", "B", "C", "D", "F"}
            strSoccValveBodyConnection = New String() {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J"}
            strSoccValveBodyMaterial = New String() {"A", "B", "C", "D", "E", "F"}
            strSoccValveBodyRating = New String() {"A", "B", "C", "D", "F", "A", "A", "A", "A", "A", "A", "A", "A", "A"}
            strSoccValveBodySize = New String() {"A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "A", "A", "A", "A", "A", "A", "A"}
            strSoccValveBodyFlowCharacteristics = New String() {"A", "B", "C", "D", "E"}
            ' The 30 and 60 arrays are parallel short and long spellings of the same product
            ' lines, e.g. index 4 is ECONDRV in one and ECONODRIVE in the other.
            strProductLines30 = New String() {"{PRD LN}", "453X SERIES", "DURADRV", "DURADRV", "ECONDRV", "GEARTRN", "GEARTRN", "PNEUMATIC", "ULTRDRV", "HYDRAUL", "POPTOP"}
            strProductLines60 = New String() {"{PRD LN}", "453X SERIES", "DURADRIVE", "DURADRIVE", "ECONODRIVE", "GEARTRAIN", "GEARTRAIN", "PNEUMATIC", "ULTRADRIVE", "HYDRAULIC", "POPTOP"}
            strSoccActuatorType = New String() {"A", "B", "C"}
            strSoccActuatorStrokeMovement = New String() {"A", "B", "C", "D"}
            strSoccActuatorPositionFeedback = New String() {"A", "B", "C", "D", "E", "A", "H", "A", "F", "G", "A", "A", "A"}
            strSoccActuatorAuxSwitches = New String() {"A", "B", "C", "D", "F"}
            strSoccValveAssemblyFailSafePosition = New String() {"A", "F", "B", "C", "D", "E"}

            ' ReDim Preserve to 50 gives 51 slots (0 to 50) and keeps the original 11 entries.
            ' Only 37 and 45 are then filled, so indexes 11 to 50 are Nothing except those two.
            ReDim Preserve strProductLines30(50)
            strProductLines30(37) = "MX SERS"
            strProductLines30(45) = "FORTA"
            ReDim Preserve strProductLines60(50)
            strProductLines60(37) = "MX SERIES"
            strProductLines60(45) = "FORTA"
        End Sub
    End Class

End Class
