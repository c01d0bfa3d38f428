Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Qt.Pz
Imports Aldenor.Text
Imports System.Data.SqlClient
Imports Aldenor.Types


Partial Public Class VeltaLiaFormPartsDatabaseTest1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Inserts IxvotoParts into Pz_Parts, then adds PDF, vendor and design-field sub-records
    ''' keyed by the generated PartUIDs. It returns at the first failure with the error text; an
    ''' empty string means success.
    ''' </summary>
    Private Function ImportIxvotoParts() As String
        Dim msErr As String = String.Empty
        Dim sSQL As String = String.Empty
        Dim sImportFileWildcard As String = "Ixvoto-*.xls"

        Dim ImportSourceID As Integer = VeltaLiaPzDataTables.Pz_Schema_ImportSources.GetImportSourceID(PzConnection, _
                                                                                                    sImportFileWildcard, _
                                                                                                    msErr)
        ' An ImportSourceID of 0 means the lookup failed; msErr carries the reason.
        If ImportSourceID = 0 Then
            Return msErr
        End If

        'Clear the previous records with our new ImportSourceID:
        SetStatusText("Removing Old Records...", False, False)
        ' Deleting first makes the import repeatable. Without it, a second run would add a second
        ' copy of every part under the same ImportSourceID, and the PartUID query below would
        ' return both the old and the new rows.
        msErr = VeltaLiaPzDataTables.DeleteRecordsByImportSourceID(PzConnection, _
                                                              ImportSourceID)
        If msErr <> String.Empty Then Return msErr

        Dim dt As DataTable = IxvotoParts

        SetStatusText("Adding constant columns...")
        ' These constant columns give every row the same value, so the bulk copy mappings below
        ' can supply them.
        SwDataTable.AddColumnWithConstantValue(dt, "DatabaseName", "IXVOTO")
        SwDataTable.AddColumnWithConstantValue(dt, "ImportSourceID", ImportSourceID)
        SwDataTable.AddColumnWithConstantValue(dt, "LocaleInDs8", True)
        SwDataTable.AddColumnWithConstantValue(dt, "LocaleInTacXls", False)

        SetStatusText("Trim the columns...")
        SwDataTable.TrimColumn(dt, "Description")
        SwDataTable.TrimColumn(dt, "DescriptionShort", 30)

        Dim mappings As New SwDataTableColumnMappingList()
        mappings.AddColumns(New String() {"DatabaseName", _
                            "ImportSourceID", _
                            "LocaleInDs8", _
                            "LocaleInTacXls", _
                            "CategoryClass", _
                            "MfgID", _
                            "MfgPartNumber", _
                            "MfgListPrice", _
                            "Description", _
                            "DescriptionShort", _
                            "IsNewConstructionPart", _
                            "IsAccessory", _
                            "AccessoryClass", _
                            "PhysWidth", _
                            "PhysHeight", _
                            "PhysDepth", _
                            "PhysUnits"})

        SetStatusText("Bulk Inserting Parts...")
        msErr = SwSqlBulkCopy.PerformBulkCopy(dt, _
                                              PzConnection, _
                                              "Pz_Parts", _
                                              mappings)
        If msErr <> String.Empty Then Return msErr

        'Let the database assign unique PartIDs...
        'Query all the imported part UIDs and MfgPartNumber to construct our lookup table:
        SetStatusText("Querying Generated PartUIDs...")
        ' Only rows under this ImportSourceID come back, and the old ones were deleted above, so
        ' these are the PartUIDs the database just assigned. The lookup matches on MfgPartNumber,
        ' so each spreadsheet row gets the right PartUID only if part numbers are distinct within
        ' this import source.
        sSQL = "SELECT PartUID, MfgPartNumber FROM Pz_Parts WHERE ImportSourceID = " & ImportSourceID & " ORDER BY MfgPartNumber"
        Dim ptUIDs As DataTable = PzConnection.ExecuteDataTable(sSQL, "IDs", msErr)
        If ptUIDs Is Nothing Then Return msErr
        Dim PartUIDs As New SwLookupTable(ptUIDs)
        PartUIDs.IgnoreErrors = True

        ' The valve body, actuator and assembly imports key their sub-records on this lookup, so
        ' ImportIxvotoParts must run before any of them.
        IxvotoPartUIDs = PartUIDs
        ' This writes the generated PartUID into each row of dt. The PDF and vendor loops and the
        ' Pz_Parts_DsFields bulk copy all read PartUID from these rows, so this join must come
        ' before them.
        msErr = SwDataTable.Join(dt, "MfgPartNumber", "PartUID", PartUIDs, "MfgPartNumber", "PartUID")
        If msErr <> String.Empty Then Return msErr

        SetStatusText("Building PDF Files Sub-Table...")
        Dim ptPdfFiles As DataTable = VeltaLiaPzDataTables.Pz_Parts_PdfFiles.GetEmptyDataTable()
        For Each dr As DataRow In dt.Rows
            Dim PartUID As Integer   'The PartUID returned from the db action.

            PartUID = SwDataRow.GetIntegerValue(dr, "PartUID")
            ' A PartUID of 0 means no generated ID was joined to this row; the import returns an
            ' error before sub-records are built for it.
            If PartUID = 0 Then Return "No PartUID was found for part number '" & SwDataRow.GetStringValue(dr, "MfgPartNumber") & "'."

            Dim sPdfSubmittal As String = SwDataRow.GetStringValue(dr, "PdfSubmittal").Trim()
            If sPdfSubmittal <> String.Empty Then
                ' Each non-blank PDF column adds one row with its own type code (1, 2 or 99), so a
                ' part gets between zero and three PDF rows.
                VeltaLiaPzDataTables.Pz_Parts_PdfFiles.AddRow(ptPdfFiles, PartUID, ImportSourceID, 1, sPdfSubmittal)
            End If

            Dim sPdfInstall As String = SwDataRow.GetStringValue(dr, "PdfInstall").Trim()
            If sPdfInstall <> String.Empty Then
                VeltaLiaPzDataTables.Pz_Parts_PdfFiles.AddRow(ptPdfFiles, PartUID, ImportSourceID, 2, sPdfInstall)
            End If

            Dim sPdfOther As String = SwDataRow.GetStringValue(dr, "PdfOther").Trim()
            If sPdfOther <> String.Empty Then
                VeltaLiaPzDataTables.Pz_Parts_PdfFiles.AddRow(ptPdfFiles, PartUID, ImportSourceID, 99, sPdfOther)
            End If
        Next

        SetStatusText("Bulk Inserting PDF Sub-Records...")
        ' No mapping list is passed, so this relies on the columns built by GetEmptyDataTable
        ' matching Pz_Parts_PdfFiles.
        msErr = SwSqlBulkCopy.PerformBulkCopy(ptPdfFiles, PzConnection, "Pz_Parts_PdfFiles")
        If msErr <> String.Empty Then Return msErr


        SetStatusText("Building Vendors Sub-Table...")
        Dim ptVendors As DataTable = VeltaLiaPzDataTables.Pz_Parts_Vendors.GetEmptyDataTable()
        For Each dr As DataRow In dt.Rows
            Dim sVendorID As String = SwDataRow.GetStringValue(dr, "VendorID").Trim()
            Dim sMfgPartNumber As String = SwDataRow.GetStringValue(dr, "MfgPartNumber").Trim()
            ' Every vendor row uses multiplier class "A" with DiscountOfMfgListPrice; no per-part
            ' class is read from the sheet.
            Dim sPriceMultiplerClass As String = "A"
            Dim PartUID As Integer   'The PartUID returned from the db action.

            PartUID = SwDataRow.GetIntegerValue(dr, "PartUID")
            If PartUID = 0 Then Return "No PartUID was found for part number '" & sMfgPartNumber & "'."

            VeltaLiaPzDataTables.Pz_Parts_Vendors.AddRow(ptVendors, _
                                                     PartUID, _
                                                     ImportSourceID, _
                                                     sVendorID, _
                                                     sMfgPartNumber, _
                                                     True, True, _
                                                     PzVendorPriceMethod.DiscountOfMfgListPrice, _
                                                     sPriceMultiplerClass, 0)
        Next

        SetStatusText("Bulk Inserting Vendor Sub-Records...")
        msErr = SwSqlBulkCopy.PerformBulkCopy(ptVendors, PzConnection, "Pz_Parts_Vendors")
        If msErr <> String.Empty Then Return msErr

        'Bulk insert all parts and their new PartUIDs into Pz_Parts_DsFields...
        mappings = New SwDataTableColumnMappingList()
        ' This reuses dt, which now holds the joined PartUID, to feed Pz_Parts_DsFields.
        mappings.AddColumns(New String() {"PartUID", "ImportSourceID", _
                            "IsTestedPart", _
                            "SoccCategory", _
                            "SoccBitmap", _
                            "SoccIoType", _
                            "SoccShape", _
                            "D4", "D5", "D6", _
                            "T1", "T2", "T3", "T4", "T5", "T6", "T7", "T8", "T9", "T10", _
                            "T11", "T12", "T13", "T14", "T15", "T16", "T17", "T18", "T19", "T20", _
                            "T21", "T22", "T23", "T24", "TA"})
        ' The sheet's SortA and SortB columns are stored under different column names in
        ' Pz_Parts_DsFields.
        mappings.AddOrUpdateMapping("SortA", "SoccSortA")
        mappings.AddOrUpdateMapping("SortB", "SoccSortB")

        SetStatusText("Bulk Inserting DS Fields Sub-Records...")
        msErr = SwSqlBulkCopy.PerformBulkCopy(dt, PzConnection, "Pz_Parts_DsFields", mappings)
        If msErr <> String.Empty Then Return msErr

        Return msErr
    End Function

    ''' <summary>
    ''' Imports valve body sub-records for parts already inserted. It relies on IxvotoPartUIDs
    ''' having been set by ImportIxvotoParts. Returns an empty string on success, otherwise the
    ''' error text.
    ''' </summary>
    Private Function ImportIxvotoValveBodies(ByRef mlWarnings As SwMessageCollection) As String
        Dim sImportFileWildcard As String = "Ixvoto-*.xls"

        Dim ptSubPart As New VeltaLiaPzDataTables.Pz_Parts_ValveBodies()
        Dim dt As DataTable = IxvotoValveBodies

        'Columns that are specific to our SubPart Type, which are to be placed
        'into the ValveData xml field:
        Dim DsBookValveDataColNames() As String = _
        {"ValveBodySize", "ValveBodySsTrim", _
        "ValveMediumLiquid", "ValveMediumSteam", _
        "ValveMaxGPM", "ValveCvRating", _
        "ValveMinFluidTempF", "ValveMaxFluidTempF", _
        "ValveMaxDiffPressure", _
        "ValveImageFileName"}

        'Columns that are specific to our SubPart Type, not listed in DsBookValveDataColNames(), which are to be saved in 
        'in the form of joined TextStrings...
        Dim DsBookValveIncludeTextColNames() As String = _
        {"ValvePattern", "ValveBodyStyle", _
        "ValveBodySizeUnits", "ValveConnection", _
        "ValveBodyMaterial", "ValveBodyRating", _
        "ValveFlowCharacteristics"}

        Dim sErr As String = ImportSubTable(ptSubPart, sImportFileWildcard, dt, _
                                            DsBookValveDataColNames, _
                                            DsBookValveIncludeTextColNames, _
                                            IxvotoPartUIDs, _
                                            mlWarnings)
        If sErr <> String.Empty Then Return sErr

        Return sErr
    End Function

    ''' <summary>
    ''' Imports actuator sub-records. Like the valve bodies, it needs IxvotoPartUIDs from
    ''' ImportIxvotoParts. Returns an empty string on success.
    ''' </summary>
    Private Function ImportIxvotoActuators(ByRef mlWarnings As SwMessageCollection) As String
        Dim sImportFileWildcard As String = "Ixvoto-*.xls"

        Dim ptSubPart As New VeltaLiaPzDataTables.Pz_Parts_Actuators()
        Dim dt As DataTable = IxvotoActuators

        'Columns that are specific to our SubPart Type, which are to be placed
        'into the ActuatorData xml field:
        Dim DsBookActuatorDataColNames() As String = _
        {"Valve:ActuatorDeviceValve", "Damper:ActuatorDeviceDamper", _
         "HasFeedback:ActuatorHasFeedback", "HasPositioner:ActuatorHasPositioner", _
         "IsDoubleActing:ActuatorIsDoubleActing", _
         "HasFailSafe:ActuatorHasFailSafe", "SignalRange:ActuatorSignalRange", _
         "PwrPneumatic:ActuatorPowerSourcePneumatic", _
         "Pwr12Vac:ActuatorPowerSource12Vac", "Pwr12Vdc:ActuatorPowerSource12Vdc", _
         "Pwr24Vac:ActuatorPowerSource24Vac", "Pwr24Vdc:ActuatorPowerSource24Vdc", _
         "Pwr110Vac:ActuatorPowerSource110Vac", "Pwr120Vac:ActuatorPowerSource120Vac", _
         "Pwr208Vac:ActuatorPowerSource208Vac", "Pwr220Vac:ActuatorPowerSource220Vac", _
         "Pwr230Vac:ActuatorPowerSource230Vac", "Pwr240Vac:ActuatorPowerSource240Vac", _
         "Pwr277Vac:ActuatorPowerSource277Vac", _
         "VaRating:ActuatorVaRating", "AirConsumption:ActuatorAirConsumption", _
         "ActuatorAcFreq50", "ActuatorAcFreq60", "ActuatorTorqueInLb", _
         "ActuatorImageFileName", _
         "HasSection1", "HasSection2", "HasSection3", "HasSection4", "HasSection5", "HasSection6", _
         "C1", "C1Text", "C2", "C2Text", "C3", "C3Text", "C3Ground", "C4", "C4Text", _
         "C5", "C5Text", "C6", "C6Text", "C7", "C7Text", "C7Ground", _
         "R1Show", "R1Text", "R2Show", "R2Text", _
         "S1Text", "S1", "S1NoShow", "S2", "S3", "S3NoShow", _
         "S4Text", "S4", "S4NoShow", "S5", "S5NoShow", "S6", "S6NoShow", "SConnect", _
         "V1", "V2", "V3", "V4", "V5", "V6"}

        'Columns that are specific to our SubPart Type, not listed in DsBookActuatorDataColNames(), which are to be saved in 
        'in the form of joined TextStrings...
        Dim DsBookActuatorIncludeTextColNames() As String = _
        {"ProductLine:ActuatorProductLine", "ActuatorType", _
         "ElectricSubType:ActuatorSubType", "Signal:ActuatorSignal", "ActuatorSignalSubType", _
         "AuxSwitches:ActuatorAuxSwitches", "StrokeMovement:ActuatorStrokeMovement", _
         "PositionFeedback:ActuatorPositionFeedback", "ShapeClass:ActuatorShapeClass", _
         "ActuatorNemaRating"}

        Dim sErr As String = ImportSubTable(ptSubPart, sImportFileWildcard, dt, _
                                            DsBookActuatorDataColNames, _
                                            DsBookActuatorIncludeTextColNames, _
                                            IxvotoPartUIDs, _
                                            mlWarnings)
        If sErr <> String.Empty Then Return sErr

        Return sErr
    End Function

    ''' <summary>
    ''' Imports valve assembly sub-records. It needs IxvotoPartUIDs from ImportIxvotoParts.
    ''' Returns an empty string on success.
    ''' </summary>
    Private Function ImportIxvotoValveAssemblies(ByRef mlWarnings As SwMessageCollection) As String
        Dim sImportFileWildcard As String = "Ixvoto-*.xls"

        Dim ptSubPart As New VeltaLiaPzDataTables.Pz_Parts_ValveAssemblies()
        Dim dt As DataTable = IxvotoValveAssemblies

        'Columns that are specific to our SubPart Type, which are to be placed
        'into the ValveOrActuatorAssemblyData xml field:
        Dim DsBookAssemblyDataColNames() As String = _
        {
        "ValvePartBody",
        "ValvePartActuator",
        "ValvePartLinkage",
        "ValvePartPositioner",
        "ValvePartAccessory",
        "ValveHasFailSafe",
        "ValveAssemblySignalRange",
        "ValveCloseOffStemUp15Psi",
        "ValveCloseOffStemUp20Psi",
        "ValveCloseOffStemDown15Psi",
        "ValveCloseOffStemDown20Psi",
        "ValveAssemblyHasPositioner"
        }

        'Columns that are specific to our SubPart Type, not listed in DsBookAssemblyDataColNames(), which are to be saved in 
        'in the form of joined TextStrings...
        Dim DsBookAssemblyIncludeTextColNames() As String = _
        {
        "ValveFailSafePosition"
        }

        Dim sErr As String = ImportSubTable(ptSubPart, sImportFileWildcard, dt, _
                                            DsBookAssemblyDataColNames, _
                                            DsBookAssemblyIncludeTextColNames, _
                                            IxvotoPartUIDs, _
                                            mlWarnings)
        If sErr <> String.Empty Then Return sErr

        Return sErr
    End Function


    ''' <summary>
    ''' Replaces strDestTableName in the Access file with a copy of strSourceTableName. Returns an
    ''' empty string on success.
    ''' </summary>
    Public Function ExportToAccess(ByVal strSourceTableName As String, _
                                   ByVal strDestDatabaseFileName As String, _
                                   ByVal strDestTableName As String) As String
        Dim msErr As String = String.Empty
        Dim sSQL As String = String.Empty

        Dim dbDest As New SwDbConnection(strDestDatabaseFileName)


        'Write all our data tables to the Access database,
        'deleting any pre-existing tables...
        sSQL = "DROP TABLE [" & strDestTableName.Replace("]", "]]") & "]"
        dbDest.ExecuteNonQuery(sSQL, msErr)

        ' SELECT INTO creates the destination table from the source's columns. That is why the
        ' table is dropped first: it lets the export run again over an existing table. The
        ' bracketed ODBC prefix makes the query read the source table from SQL Server.
        sSQL = "SELECT * INTO [DestTableName] FROM [odbc;driver={SQL Server};server=sqlserver.example;database=Pz;uid=DB_USER_PLACEHOLDER;pwd=DB_PASSWORD_PLACEHOLDER].[SourceTableName]"
        ' The placeholder words in the query text are replaced with the escaped source and
        ' destination names.
        sSQL = sSQL.Replace("SourceTableName", strSourceTableName.Replace("]", "]]"))
        sSQL = sSQL.Replace("DestTableName", strDestTableName.Replace("]", "]]"))

        dbDest.ExecuteNonQuery(sSQL, msErr)

        If msErr <> String.Empty Then Return msErr

        Return msErr
    End Function


    ''' <summary>
    ''' The steps run in order, and the first error jumps to Done, so the tables after it are not
    ''' written to the cache.
    ''' </summary>
    Private Sub btnCachePzToDs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCachePzToDs.Click
        Dim msErr As String = String.Empty

        'Write all our data tables to the Access database,
        'deleting any pre-existing tables...
        Me.txtOutput.Clear()
        SetStatusText("Copying Template Cache Database...", True, True)
        ' The cache is rebuilt from the template on every run, overwriting the old file.
        ' ExportClassPropertyIndexToDsAccess clears tables it expects to find, so they must exist
        ' in the template.
        msErr = SwFile.FileCopy(Me.fnbDsCacheTemplate.FileName, Me.fnbDsCache.FileName, True)
        If msErr <> String.Empty Then GoTo Done

        'Write the ClassIndex, PropertyIndex and PropertyValues tables.. 
        SetStatusText("Cache Class/Property Index Tables to Ds...")
        msErr = ExportClassPropertyIndexToDsAccess()
        If msErr <> String.Empty Then GoTo Done

        SetStatusText("Cache Discount Multipliers Table to Ds...")
        msErr = ExportToAccess("Pz_Parts_DiscountMultipliers", fnbDsCache.FileName, "DiscountMultipliers")
        If msErr <> String.Empty Then GoTo Done

        SetStatusText("Cache Companies Table to Ds...")
        msErr = ExportToAccess("vw_PzToDs_Companies", fnbDsCache.FileName, "Companies")
        If msErr <> String.Empty Then GoTo Done

        SetStatusText("Cache Parts Table to Ds...")
        msErr = ExportPartsToDsAccess()
        If msErr <> String.Empty Then GoTo Done

        SetStatusText("Cache Parts_ValveBodies Table to Ds...")
        msErr = ExportPartsValveBodiesToDsAccess()
        If msErr <> String.Empty Then GoTo Done

        SetStatusText("Cache Parts_Actuators Table to Ds...")
        msErr = ExportPartsActuatorsToDsAccess()
        If msErr <> String.Empty Then GoTo Done

        SetStatusText("Cache Parts_ValveAssemblies Table to Ds...")
        msErr = ExportPartsValveAssembliesToDsAccess()
        If msErr <> String.Empty Then GoTo Done

        SetStatusText("Done", True)

Done:
        If msErr <> String.Empty Then
            SetStatusText("ERROR: " & msErr, True)
            MessageBox.Show(msErr)
        Else
            MessageBox.Show("Export Complete")
        End If
    End Sub

    Private Function ExportClassPropertyIndexToDsAccess() As String
        Dim msErr As String = String.Empty
        Dim sSQL As String = String.Empty

        ' This array and mdt are paired by index; source mt(i) is copied into destination mdt(i).
        ' Both must keep the same length and order.
        Dim mt() As String = {"Pz_Schema_ClassIndex", _
                              "Pz_Schema_PropertyIndex", _
                              "Pz_Schema_PropertyValues"}

        Dim mdt() As String = {"_ClassIndex", _
                               "_PropertyIndex", _
                               "_PropertyValues_Integer"}

        Dim i As Integer

        For i = 0 To mt.Length - 1
            SetStatusText("Clear " & mdt(i) & " in Destination...")
            Dim dbDest As New SwDbConnection(Me.fnbDsCache.FileName)
            ' This fails if the table is not in the cache, which ends the loop with that error.
            ' The table therefore has to come from the template copied in btnCachePzToDs_Click.
            sSQL = "DELETE FROM " & mdt(i)
            dbDest.ExecuteNonQuery(sSQL, msErr)
            If msErr <> String.Empty Then GoTo Done

            'Write all our data tables to the Access database...
            SetStatusText("Exporting recrods from " & mt(i) & "to " & mdt(i) & " in Destination...")

            msErr = ExportToAccess(mt(i), fnbDsCache.FileName, mdt(i))
            If msErr <> String.Empty Then GoTo Done
        Next


Done:
        ' Assigning to the function name sets the return value; an empty string means all three
        ' tables were copied.
        ExportClassPropertyIndexToDsAccess = msErr
    End Function

End Class
