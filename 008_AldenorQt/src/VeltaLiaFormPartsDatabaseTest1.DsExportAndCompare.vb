' Exports parts data from the Pz SQL tables into the Access cache file chosen in fnbDsCache,
' compares that cache with a second Access file, and starts the valve part description generation.
' Each export empties its Access table, reads the Pz rows, fills a SQL staging table by bulk copy
' and hands it to ExportToAccess for the Access copy. The Parts export also reshapes rows in
' memory first: vendor data, units on dimensions and PDF file names. Errors travel as strings,
' where empty means success, and every step is checked before the next one runs. The comparison
' loads one table from both Access files, pairs rows by MfgPartNumber and writes the mismatches to
' a log file.
Imports System.Data
Imports Aldenor.Data
Imports Aldenor.Qt.Pz
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports System.Data.SqlClient
Imports Aldenor.IO

Partial Class VeltaLiaFormPartsDatabaseTest1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the cache Parts table by merging Pz_Parts, its DsFields, one vendor row and the PDF
    ''' rows for each part. The rows are staged in Pz_zTemp_DsParts and then moved into Access.
    ''' Returns the first error text, or an empty string.
    ''' </summary>
    Private Function ExportPartsToDsAccess() As String

        Dim strError As String = String.Empty
        Dim strCmd As String = String.Empty

        ' The Access Parts table is emptied before any source is read, so a failure at any later
        ' step leaves it empty until a later run succeeds.
        SetStatusText("Clear [Parts] in Destination...")
        Dim dbDestination As New SwDbConnection(Me.fnbDsCache.FileName)
        strCmd = "DELETE FROM Parts"
        dbDestination.ExecuteNonQuery(strCmd, strError)
        ' This returns directly rather than through Done, because nothing else has been set up
        ' yet.
        If strError <> String.Empty Then Return strError

        ' The table was just emptied, so this query returns no rows but gives the Access column
        ' schema. Every row built below is created from it, so its columns match the target.
        strCmd = "SELECT * FROM Parts"
        Dim dtDestination As DataTable = dbDestination.ExecuteDataTable(strCmd, "Parts", strError)
        If dtDestination Is Nothing Then GoTo Done

        SetStatusText("Query Pz Parts...")
        ' The LEFT JOIN keeps parts that have no DsFields row, whose DsFields columns come back
        ' null. A part with several DsFields rows would appear more than once.
        strCmd = "SELECT * FROM Pz_Parts LEFT JOIN Pz_Parts_DsFields ON Pz_Parts.PartUID = Pz_Parts_DsFields.PartUID"
        Dim dtSource As DataTable = PzConnection().ExecuteDataTable(strCmd, strError)
        If dtSource Is Nothing Then GoTo Done

        strCmd = "SELECT * FROM Pz_Parts_Vendors"
        Dim dtVendors As DataTable = PzConnection().ExecuteDataTable(strCmd, strError)
        If dtVendors Is Nothing Then GoTo Done
        ' The lookup is queried by PartUID in the loop, once per part.
        Dim ltVendors As New SwLookupTable(dtVendors, True)

        strCmd = "SELECT * FROM Pz_Parts_PdfFiles ORDER BY PartUID"
        Dim dtPdfFiles As DataTable = PzConnection().ExecuteDataTable(strCmd, strError)
        If dtPdfFiles Is Nothing Then GoTo Done


        ' IMPORT THE FIELDS
        Dim arrStringsPartsCopy() As String = New String() { _
      "PartUID" _
      , "CategoryClass" _
      , "DatabaseName" _
      , "MfgID" _
      , "MfgPartNumber" _
      , "MfgListPrice" _
      , "UnitOfMeasure" _
      , "Description" _
      , "DescriptionShort" _
      , "SoccSortA:SortA" _
      , "SoccSortB:SortB" _
      , "SoccCategory:Category" _
      , "SoccShape" _
      , "PhysUnits" _
      , "IsTestedPart" _
      , "IsNewConstructionPart" _
      , "DsPartLookupCode" _
      , "SoccBitmap" _
      , "SoccIoType" _
      , "IsAccessory" _
      , "AccessoryClass" _
      , "D4" _
      , "D5" _
      , "D6" _
      , "T1" _
      , "T2" _
      , "T3" _
      , "T4" _
      , "T5" _
      , "T6" _
      , "T7" _
      , "T8" _
      , "T9" _
      , "T10" _
      , "T11" _
      , "T12" _
      , "T13" _
      , "T14" _
      , "T15" _
      , "T16" _
      , "T17" _
      , "T18" _
      , "T19" _
      , "T20" _
      , "T21" _
      , "T22" _
      , "T23" _
      , "T24" _
      , "TA"}

        ' These are the vendor columns copied from the single vendor row that the lookup finds for
        ' a part.
        Dim arrStringsVendorsCopy() As String = New String() {"VendorID", "VendorPartNumber", "VendorDiscountCode"}

        ' Loop through the source table and create the destination rows.

        Dim dictPartUID As New Dictionary(Of Integer, DataRow)

        ' The dictionary maps each PartUID to its new destination row, so the PDF pass below can
        ' reach the row without searching.
        SetStatusText("Copying the rows into a memory table...")
        For Each drSource As DataRow In dtSource.Rows

            ' NewRow takes the Access schema, so any column that is not copied or set below keeps
            ' its default.
            Dim drDestination As DataRow = dtDestination.NewRow

            Dim intPartUID As Integer = SwDataRow.GetIntegerValue(drSource, "PartUID", 0)
            ' A PartUID seen twice in the joined source, such as a part with two DsFields rows,
            ' makes Add throw ArgumentException. A missing PartUID is stored as 0.
            dictPartUID.Add(intPartUID, drDestination)

            ' The copy list is passed whole, including entries written as two names with a colon.
            ' CopyValues reports any failure as text, and that ends the export.
            strError = SwDataRow.CopyValues(drSource, drDestination, arrStringsPartsCopy)
            If strError <> String.Empty Then GoTo Done

            ' Copy the vendor information in from the vendor part number table. 
            Dim drVendor As DataRow = ltVendors.FindRow("PartUID", intPartUID, strError)
            ' A part with no vendor row keeps the destination defaults for VendorID,
            ' VendorPartNumber and VendorDiscountCode.
            If drVendor IsNot Nothing Then
                strError = SwDataRow.CopyValues(drVendor, drDestination, arrStringsVendorsCopy)
                If strError <> String.Empty Then GoTo Done
            End If

            ' Set defaults in the destination table.
            drDestination("IsTopPart") = False
            ' Every exported part starts as not a top part and without an accessory.
            drDestination("HasAccessory") = False

            ' Append the units to the physical dimensions (adding it in rather than ignoring or assuming they are inches).
            Dim strUnits As String = SwDataRow.GetStringValue(drSource, "PhysUnits", "")
            ' A dimension that is zero, negative or missing leaves the column unset. Otherwise the
            ' unit is appended as text: width 2.5 with PhysUnits "in" becomes "2.5 in", and with
            ' no units it becomes "2.5 " with a trailing space.
            Dim dblPhysWidth As Double = SwDataRow.GetDoubleValue(drSource, "PhysWidth", 0.0)
            If dblPhysWidth > 0.0 Then
                drDestination("PhysWidth") = dblPhysWidth.ToString & " " & strUnits
            End If

            Dim dblPhysHeight As Double = SwDataRow.GetDoubleValue(drSource, "PhysHeight", 0.0)
            If dblPhysHeight > 0.0 Then
                drDestination("PhysHeight") = dblPhysHeight.ToString & " " & strUnits
            End If

            Dim dblPhysDepth As Double = SwDataRow.GetDoubleValue(drSource, "PhysDepth", 0.0)
            If dblPhysDepth > 0.0 Then
                drDestination("PhysDepth") = dblPhysDepth.ToString & " " & strUnits
            End If

            ' The row joins the table only after all its values are set, but the dictionary
            ' already holds it, so the PDF pass can still change it.
            dtDestination.Rows.Add(drDestination)
        Next

        ' The PDF rows are applied after all parts exist. Because they are ordered by PartUID,
        ' later rows of the same type for a part overwrite earlier ones, so the last file of each
        ' type wins.
        For Each drPdfFile As DataRow In dtPdfFiles.Rows

            Dim intPartUID As Integer = SwDataRow.GetIntegerValue(drPdfFile, "PartUID", 0)

            Dim pdfType As PzPdfFileType = SwDataRow.GetIntegerValue(drPdfFile, "PdfType", 0)
            Dim strFileName As String = SwDataRow.GetStringValue(drPdfFile, "PdfFileName", "")

            ' Item throws KeyNotFoundException when a PDF row's PartUID has no part among the
            ' source rows, so every PDF row must belong to an exported part.
            Dim drDestination As DataRow = dictPartUID.Item(intPartUID)

            ' Submittal and Installation each have their own column. Other and any unrecognised
            ' type both land in PdfOther.
            Select Case pdfType
                Case PzPdfFileType.Submittal
                    drDestination("PdfSubmittal") = strFileName
                Case PzPdfFileType.Installation
                    drDestination("PdfInstall") = strFileName
                Case PzPdfFileType.Other
                    drDestination("PdfOther") = strFileName
                Case Else
                    drDestination("PdfOther") = strFileName
            End Select

        Next

        ' PDF is filled per row from the three PDF columns, passed in the order Submittal,
        ' Install, Other.
        For Each drDestination As DataRow In dtDestination.Rows
            drDestination("PDF") = SwString.StrFirstNonEmpty(drDestination, _
                {"PdfSubmittal", "PdfInstall", "PdfOther"})
        Next


        ' The staging table is emptied first so that the bulk copy adds to nothing left from an
        ' earlier run.
        Dim strSqlDestinationTable As String = "Pz_zTemp_DsParts"
        strCmd = "DELETE FROM " & strSqlDestinationTable
        PzConnection().ExecuteNonQuery(strCmd, strError)
        If strError <> String.Empty Then GoTo Done

        SetStatusText("Exporting the temp table to SQL...")
        ' The bulk copy sends the in-memory rows to SQL, and ExportToAccess then copies the
        ' staging table into the Access Parts table. These two steps must run in this order.
        strError = SwSqlBulkCopy.PerformBulkCopy(dtDestination, Me.PzConnection, strSqlDestinationTable)
        If strError <> String.Empty Then GoTo Done

        SetStatusText("Copying the temp table from SQL to DS...")
        strError = ExportToAccess(strSqlDestinationTable, Me.fnbDsCache.FileName, "Parts")
        If strError <> String.Empty Then GoTo Done


        SetStatusText("Done", True)

Done:
        Return strError

    End Function

    ''' <summary>
    ''' Copies Pz_Parts_ValveBodies, with three identifying columns from Pz_Parts, into the cache
    ''' Parts_ValveBodies table through the Pz_zTemp_DsValveBodies staging table, without reshaping
    ''' the rows.
    ''' </summary>
    Private Function ExportPartsValveBodiesToDsAccess() As String

        Dim strError As String = String.Empty
        Dim strCmd As String = String.Empty

        SetStatusText("Clear [Parts_ValveBodies] in Destination...")
        Dim dbDestination As New SwDbConnection(Me.fnbDsCache.FileName)
        strCmd = "DELETE FROM Parts_ValveBodies"
        dbDestination.ExecuteNonQuery(strCmd, strError)
        If strError <> String.Empty Then Return strError

        SetStatusText("Query Pz_Parts_ValveBodies...")
        ' The LEFT OUTER JOIN keeps valve bodies whose PartUID has no Pz_Parts row, and their
        ' DatabaseName, MfgID and MfgPartNumber come back null.
        strCmd = "SELECT Pz_Parts.DatabaseName, Pz_Parts.MfgID, Pz_Parts.MfgPartNumber, Pz_Parts_ValveBodies.*" & _
          " FROM Pz_Parts_ValveBodies" & _
          " LEFT OUTER JOIN Pz_Parts ON Pz_Parts_ValveBodies.PartUID = Pz_Parts.PartUID"
        Dim dtBodies As DataTable = PzConnection().ExecuteDataTable(strCmd, strError)
        If dtBodies Is Nothing Then GoTo Done

        Dim strSqlDestinationTable As String = "Pz_zTemp_DsValveBodies"
        strCmd = "DELETE FROM " & strSqlDestinationTable
        PzConnection().ExecuteNonQuery(strCmd, strError)
        If strError <> String.Empty Then GoTo Done

        SetStatusText("Exporting the temp table to SQL...")
        ' The query result goes to SQL unchanged, so the staging table's columns must accept the
        ' joined column set.
        strError = SwSqlBulkCopy.PerformBulkCopy(dtBodies, Me.PzConnection, strSqlDestinationTable)
        If strError <> String.Empty Then GoTo Done

        SetStatusText("Copying the PzParts_ValveBodies table from SQL to DS...")
        strError = ExportToAccess(strSqlDestinationTable, Me.fnbDsCache.FileName, "Parts_ValveBodies")
        If strError <> String.Empty Then GoTo Done

Done:
        Return strError

    End Function

    ''' <summary>
    ''' Does the same as the valve body export for actuators: clear the Access table, query with the
    ''' Pz_Parts key columns, stage in Pz_zTemp_DsActuators, then copy into Parts_Actuators.
    ''' </summary>
    Private Function ExportPartsActuatorsToDsAccess() As String

        Dim strError As String = String.Empty
        Dim strCmd As String = String.Empty

        SetStatusText("Clear [Parts_Actuators] in Destination...")
        Dim dbDestination As New SwDbConnection(Me.fnbDsCache.FileName)
        strCmd = "DELETE FROM Parts_Actuators"
        dbDestination.ExecuteNonQuery(strCmd, strError)
        If strError <> String.Empty Then Return strError

        SetStatusText("Query Pz_Parts_Actuators...")
        ' Actuators without a matching Pz_Parts row are kept, with null name and part number
        ' columns.
        strCmd = "SELECT Pz_Parts.DatabaseName, Pz_Parts.MfgID, Pz_Parts.MfgPartNumber, Pz_Parts_Actuators.*" & _
          " FROM Pz_Parts_Actuators" & _
          " LEFT OUTER JOIN Pz_Parts ON Pz_Parts_Actuators.PartUID = Pz_Parts.PartUID"
        Dim dtActuators As DataTable = PzConnection().ExecuteDataTable(strCmd, strError)
        If dtActuators Is Nothing Then GoTo Done

        Dim strSqlDestinationTable As String = "Pz_zTemp_DsActuators"
        strCmd = "DELETE FROM " & strSqlDestinationTable
        PzConnection().ExecuteNonQuery(strCmd, strError)
        If strError <> String.Empty Then GoTo Done

        SetStatusText("Exporting the temp table to SQL...")
        strError = SwSqlBulkCopy.PerformBulkCopy(dtActuators, Me.PzConnection, strSqlDestinationTable)
        If strError <> String.Empty Then GoTo Done

        SetStatusText("Copying the PzParts_Actuators table from SQL to DS...")
        strError = ExportToAccess(strSqlDestinationTable, Me.fnbDsCache.FileName, "Parts_Actuators")
        If strError <> String.Empty Then GoTo Done

Done:
        Return strError

    End Function


    ''' <summary>
    ''' Does the same for valve assemblies, staged in Pz_zTemp_DsValveAssemblies and copied into
    ''' Parts_ValveAssemblies.
    ''' </summary>
    Private Function ExportPartsValveAssembliesToDsAccess() As String

        Dim strError As String = String.Empty
        Dim strCmd As String = String.Empty

        SetStatusText("Clear [Parts_ValveAssemblies] in Destination...")
        Dim dbDestination As New SwDbConnection(Me.fnbDsCache.FileName)
        strCmd = "DELETE FROM Parts_ValveAssemblies"
        dbDestination.ExecuteNonQuery(strCmd, strError)
        If strError <> String.Empty Then Return strError

        SetStatusText("Query Pz_Parts_ValveAssemblies...")
        strCmd = "SELECT Pz_Parts.DatabaseName, Pz_Parts.MfgID, Pz_Parts.MfgPartNumber, Pz_Parts_ValveAssemblies.*" & _
          " FROM Pz_Parts_ValveAssemblies" & _
          " LEFT OUTER JOIN Pz_Parts ON Pz_Parts_ValveAssemblies.PartUID = Pz_Parts.PartUID"
        Dim dtValveAssemblies As DataTable = PzConnection().ExecuteDataTable(strCmd, strError)
        If dtValveAssemblies Is Nothing Then GoTo Done

        ' Each export uses its own staging table, so emptying one does not touch the data of
        ' another.
        Dim strSqlDestinationTable As String = "Pz_zTemp_DsValveAssemblies"
        strCmd = "DELETE FROM " & strSqlDestinationTable
        PzConnection().ExecuteNonQuery(strCmd, strError)
        If strError <> String.Empty Then GoTo Done

        SetStatusText("Exporting the temp table to SQL...")
        strError = SwSqlBulkCopy.PerformBulkCopy(dtValveAssemblies, Me.PzConnection, strSqlDestinationTable)
        If strError <> String.Empty Then GoTo Done

        SetStatusText("Copying the PzParts_Actuators table from SQL to DS...")
        strError = ExportToAccess(strSqlDestinationTable, Me.fnbDsCache.FileName, "Parts_ValveAssemblies")
        If strError <> String.Empty Then GoTo Done

Done:
        Return strError

    End Function

    ''' <summary>
    ''' Compares the records in 2 tables and returns a list of records 
    ''' </summary>
    ''' <param name="dtA">The first table</param>
    ''' <param name="dtB">The second table</param>
    ''' <param name="strKeyColumnName">The name of the ID column that will be used for looking up the record to compare in the second table</param>
    ''' <param name="listColumnNames">The list of column names in the key that will be compared</param>
    ''' <param name="listIgnore">A list of specific Key=[ColumnName] A=AValue;B=BValue.  These rows will be ignored even if they show up as mis-matches</param>
    Public Shared Function CompareDataTables(ByVal dtA As DataTable, ByVal dtB As DataTable, _
      ByVal strKeyColumnName As String, ByVal listColumnNames As List(Of String), _
      ByVal listIgnore As List(Of String), _
      ByVal intFlags As SwDataRow.CompareValuesFlags) As SwMessageCollection

        ' Each message holds either a missing key or the column differences for one key.
        Dim mlMismatches As New SwMessageCollection()

        ' Both views are sorted by the key, and each row of dtA is paired with the row of dtB that
        ' has its key; the nth of several rows with one key is paired with the nth in dtB. A key
        ' that dtB lacks is reported; rows only in dtB are never examined. The order among rows
        ' with equal keys is not fixed by the sort.
        Dim dvA As New DataView(dtA, String.Empty, strKeyColumnName, DataViewRowState.CurrentRows)
        Dim dvB As New DataView(dtB, String.Empty, strKeyColumnName, DataViewRowState.CurrentRows)

        For intIndex As Integer = 0 To dvA.Count - 1

            Dim drA As DataRow = dvA.Item(intIndex).Row
            ' FindRows searches on the view's sort column, which is the key column, so it returns
            ' every dtB row with this key.
            Dim drvB As DataRowView() = dvB.FindRows(drA(strKeyColumnName))
            ' This finds where drA falls among the dtA rows with the same key. For example, if dtA
            ' has two rows with key "X" and dtB has one, the second dtA row gets intNth 1; since 1
            ' >= 1, it is reported as missing.
            Dim intNth As Integer = Array.FindIndex(dvA.FindRows(drA(strKeyColumnName)), Function(drv) drv.Row Is drA)
            If intNth >= drvB.Length Then
                mlMismatches.AddMessage("KEY=" & drA(strKeyColumnName).ToString & "::No row with this key in the second table")
                Continue For
            End If
            Dim drB As DataRow = drvB(intNth).Row

            ' An empty result means every listed column matched, or that each difference was on
            ' the ignore list.
            Dim strError As String = CompareDataRows(drA, drB, _
              strKeyColumnName, listColumnNames, listIgnore, intFlags)
            If strError <> String.Empty Then
                mlMismatches.AddMessage("KEY=" & drA(strKeyColumnName).ToString & "::" & strError)
            End If

        Next

        Return mlMismatches

    End Function
    ''' <summary>
    ''' Compares the listed columns of two rows and returns the differences, each written as
    ''' "[Column] A=value,B=value;". It returns an empty string when nothing differs. This text is
    ''' also the format the ignore list must match exactly.
    ''' </summary>
    Public Shared Function CompareDataRows(ByVal drA As DataRow, ByVal drB As DataRow, _
      ByVal strKeyColumnName As String, ByVal listColumnNames As List(Of String), _
      ByVal listIgnore As List(Of String), _
      ByVal intFlags As SwDataRow.CompareValuesFlags) As String

        Dim strM As String = String.Empty
        For Each strColumnName As String In listColumnNames
            ' The comparison uses intFlags, such as string trimming, but the ignore text below is
            ' built from the raw values. An ignore entry must therefore match the untrimmed
            ' values.
            If Not SwDataRow.CompareValues(drA, drB, strColumnName, strColumnName, intFlags) Then
                Dim strC As String = "[" & strColumnName & "] A=" & drA(strColumnName).ToString & _
                  ",B=" & drB(strColumnName).ToString
                ' For example, PhysUnits "in" in A and empty in B gives "[PhysUnits] A=in,B=".
                ' That equals an entry in the Parts ignore list, so this difference is skipped.
                If listIgnore.Contains(strC) Then
                    Continue For
                End If
                strM &= strC & ";"
            End If
        Next

        Return strM

    End Function

    ''' <summary>
    ''' Compares each checked table in turn, Parts first. The first error stops the tables after it
    ''' and is shown in a message box.
    ''' </summary>
    Private Sub btnCompareDsCacheToPartsOriginal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompareDsCacheToPartsOriginal.Click
        Dim strError As String = String.Empty

        SwForm.HourglassOn(Me)

        If Me.chkCompareParts.Checked Then
            Dim listIgnoreParts As New List(Of String)
            ' Each entry is one known difference written in CompareDataRows' format, so it
            ' suppresses only that exact column and value pair.
            listIgnoreParts.Add("[PhysUnits] A=in,B=")
            listIgnoreParts.Add("[PdfInstall] A=,B=F27086-6.PDF")
            listIgnoreParts.Add("[IsTestedPart] A=False,B=True")
            listIgnoreParts.Add("[PdfOther] A=,B=F26646-5.PDF")
            listIgnoreParts.Add("[AccessoryClass] A=,B=Actuator")
            listIgnoreParts.Add("[PDF] A=,B=F-26785-3")
            strError = CompareDsCacheToPartsOriginal("Parts", listIgnoreParts)
            If strError <> String.Empty Then GoTo Done
        End If

        If Me.chkCompareValveBodies.Checked Then
            Dim listIgnoreValveBodies As New List(Of String)
            strError = CompareDsCacheToPartsOriginal("Parts_ValveBodies", listIgnoreValveBodies)
            If strError <> String.Empty Then GoTo Done
        End If

        If Me.chkCompareActuators.Checked Then
            Dim listIgnoreActuators As New List(Of String)
            strError = CompareDsCacheToPartsOriginal("Parts_Actuators", listIgnoreActuators)
            If strError <> String.Empty Then GoTo Done
        End If

        If Me.chkCompareValveAssemblies.Checked Then
            Dim listIgnoreValveAssemblies As New List(Of String)
            strError = CompareDsCacheToPartsOriginal("Parts_ValveAssemblies", listIgnoreValveAssemblies)
            If strError <> String.Empty Then GoTo Done
        End If

        SwForm.HourglassOff(Me)

Done:
        SwForm.HourglassOff(Me)
        If strError <> String.Empty Then
            MessageBox.Show(strError)
        End If

    End Sub

    ''' <summary>
    ''' Loads one table from both Access files and logs the rows whose values differ. The original
    ''' file is table A and the cache is table B, so original rows missing from the cache are
    ''' reported but rows found only in the cache are not.
    ''' </summary>
    Private Function CompareDsCacheToPartsOriginal(ByVal strTableName As String, _
        ByVal listIgnore As List(Of String)) As String

        Dim strError As String = String.Empty


        Dim dbCache As New SwDbConnection(Me.fnbDsCache.FileName)
        Dim dbOriginal As New SwDbConnection(Me.fnbDsPartsOriginal.FileName)

        ' The brackets let table names that contain an underscore, or other special characters, be
        ' used as written.
        Dim strSql As String = "SELECT * FROM [" & strTableName & "]"
        Dim dtDsCache As DataTable = dbCache.ExecuteDataTable(strSql, strError)
        If dtDsCache Is Nothing Then GoTo Done

        Dim dtDsPartsOriginal As DataTable = dbOriginal.ExecuteDataTable(strSql, strError)
        If dtDsPartsOriginal Is Nothing Then GoTo Done

        Dim listSort As New List(Of String)
        ' The column list comes from the original file, so only its columns are compared. A column
        ' that exists only in the cache is never checked.
        For Each col As DataColumn In dtDsPartsOriginal.Columns
            listSort.Add(col.ColumnName)
        Next
        ' PartUID is left out, so a differing PartUID alone does not count as a mismatch. Rows are
        ' paired by MfgPartNumber instead.
        listSort.Remove("PartUID")

        Dim intFlags As SwDataRow.CompareValuesFlags = SwDataRow.CompareValuesFlags.TrimStringsBeforeComparing
        Dim smc As SwMessageCollection = CompareDataTables(dtDsPartsOriginal, dtDsCache, _
          "MfgPartNumber", listSort, listIgnore, intFlags)

        ' The count is taken before this summary line is added. It includes both differing rows
        ' and keys missing from the cache.
        smc.AddMessage("Total Rows with Mismatches: " & smc.Count.ToString, SwMessageType.Emphasized)

        ' The log goes to a file named after the table in the Temp folder under the application
        ' path.
        smc.ShowMessageLog(SwFile.ApplicationPathWithTrailingSlash & "Temp\DataTable Compare for " & strTableName & ".txt", String.Empty, False, "Display Messages", False)

Done:
        Return strError

    End Function

    Private Sub btnGenerateValvePartDescriptionsAndSoccBitmaps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateValvePartDescriptions.Click

        Dim strError As String = String.Empty

        ' Yes limits the output to parts whose new description differs from the current one. Any
        ' other answer includes all parts.
        Dim boolExceptionsOnly As Boolean = SwMessageBox.ShowConfirmMessage("Do you want to generate a list of only the new descriptions that differ from the current descriptions (if not, all parts will be included)?") = DialogResult.Yes

        strError = GenerateValvePartDescriptions(boolExceptionsOnly)

        If strError <> "" Then SwMessageBox.ShowError(strError)

    End Sub

    ''' <summary>
    ''' Loads the valve body, actuator and assembly views over one opened command and runs the three
    ''' generators in order, all sharing one set of lists. Returns the first error, or an empty
    ''' string.
    ''' </summary>
    Private Function GenerateValvePartDescriptions(ByVal boolExceptionsOnly As Boolean) As String

        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty

        Dim dbPz As SwDbConnection = PzConnection()
        Dim cmd As SwDbCommand = dbPz.Open(strError)
        If cmd Is Nothing Then GoTo Done

        strSql = VeltaLiaPzDataTables.Pz_Parts_ValveBodies.vw_Pz_Parts_ValveBodiesEx()
        Dim dtBodies As DataTable = cmd.ExecuteDataTable(strSql, "Bodies", strError)
        If dtBodies Is Nothing Then GoTo Done
        ' The body and actuator lookups are passed to the assembly step, so both tables must load
        ' before assemblies are described.
        Dim ltBodies As New SwLookupTable(dtBodies)

        strSql = VeltaLiaPzDataTables.Pz_Parts_Actuators.vw_Pz_Parts_ActuatorsEx()
        Dim dtActuators As DataTable = cmd.ExecuteDataTable(strSql, "Actuators", strError)
        If dtActuators Is Nothing Then GoTo Done
        Dim ltActuators As New SwLookupTable(dtActuators)

        strSql = VeltaLiaPzDataTables.Pz_Parts_ValveAssemblies.vw_Pz_Parts_ValveAssembliesEx()
        Dim dtAssemblies As DataTable = cmd.ExecuteDataTable(strSql, "Assemblies", strError)
        If dtAssemblies Is Nothing Then GoTo Done

        ' One lists object collects the output of all three generators.
        Dim lists As New GenerateValvePartDescriptionLists()

        strError = GenerateValveBodyDescriptions(dtBodies, lists, boolExceptionsOnly)
        If strError <> String.Empty Then GoTo Done

        strError = GenerateActuatorDescriptions(dtActuators, lists, boolExceptionsOnly)
        If strError <> String.Empty Then GoTo Done

        strError = GenerateValveAssemblyDescriptions(dtAssemblies, ltBodies, ltActuators, lists, boolExceptionsOnly)
        If strError <> String.Empty Then GoTo Done

Done:
        ' Every path after a successful Open reaches this point, so the connection is closed
        ' whether the run succeeded or stopped on an error.
        If cmd IsNot Nothing Then cmd.CloseConnection()
        Return strError

    End Function

End Class
