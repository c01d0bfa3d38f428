' Previews and applies a spreadsheet-driven edit of a database table, and imports four supplier
' workbooks into the parts database. ImportFromExcel_GeneratePreview matches each imported row to
' the target table by primary key and builds an old/changed/new preview. It stores that preview
' and the import column list in form fields, opens it as a formatted worksheet and only then
' enables the update button. ImportFromExcel_UpdateDatabase reads those stored fields to write one
' UPDATE statement per changed, error-free row into txtOutput. btnImportIxvoto_Click initializes
' schema indexes, loads the workbooks through LoadIxvotoDataTables and runs the part, valve body,
' actuator and valve assembly imports in that order, stopping at the first error; ImportSubTable
' builds one sub-table in memory and bulk-copies it, collecting warnings instead of halting.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Aldenor.Data
Imports Aldenor.Qt.Pz
Imports Aldenor.Types
Imports Aldenor.Office
Imports Aldenor.Windows.Forms
Imports Aldenor.Windows.Forms.SwForm
Imports Aldenor.Windows.Forms.SwMessageBox
Imports Aldenor.IO

Partial Public Class VeltaLiaFormPartsDatabaseTest1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns an empty string on success or an error text. The primary key must be a column of the
    ''' chosen table typed Integer or String. An early return leaves the preview fields and the
    ''' update button as they were.
    ''' </summary>
    Private Function ImportFromExcel_GeneratePreview() As String

        Dim strError As String = String.Empty

        Dim strSelectQuery As String = String.Empty

        Dim boolInsert As Boolean = optImportFromExcel_Insert.Checked
        Dim boolUpdate As Boolean = optImportFromExcel_Update.Checked

        Dim strPrimaryKeyColumnName As String = txtImportFromExcel_PrimaryKey.Text

        Dim lstColumnsToPreview As List(Of String) = SwCheckedListBox.GetCheckedItemsAsStringList(lbxImportFromExcel_ColumnsToPreview, Nothing)
        Dim lstColumnsToImport As List(Of String) = SwCheckedListBox.GetCheckedItemsAsStringList(lbxImportFromExcel_ColumnsToImport, Nothing)

        ' The preview-only list drops the key and every imported column, so each of them appears
        ' once in the preview, inside its own group rather than as a plain copied column.
        lstColumnsToPreview.Remove(strPrimaryKeyColumnName)

        For Each strColumnName As String In lstColumnsToImport
            lstColumnsToPreview.Remove(strColumnName)
        Next

        ' Dropping the key from the import list means an UPDATE built later can never assign the
        ' key column.
        lstColumnsToImport.Remove(strPrimaryKeyColumnName)

        Dim arrColumnsToCopy As String() = lstColumnsToPreview.ToArray()

        Dim strToTableName As String = cbxImportFromExcel_ToTableName.SelectedItem.ToString()

        strSelectQuery = "SELECT * FROM [" & strToTableName & "]"

        ' The whole table is read, both for its column types and as the source of current values;
        ' the lookup table built over it finds target rows by key.
        Dim dtSchema As DataTable = PzConnection.ExecuteDataTable(strSelectQuery, strError)

        If dtSchema Is Nothing Then
            Return strError
        End If

        Dim ltTargetLookupTable As New SwLookupTable(dtSchema, True)

        If dtSchema.Columns.Contains(strPrimaryKeyColumnName) = False Then
            strError = "The Primary Key (" & strPrimaryKeyColumnName & ") is not a column of table " & strToTableName
            Return strError
        End If
        Dim typePrimaryKeyType As Type = dtSchema.Columns(strPrimaryKeyColumnName).DataType
        ' Types are compared by identity, so a key column typed as Long or Short counts as neither
        ' and is rejected below.
        Dim boolPrimaryKeyIsString As Boolean = (typePrimaryKeyType Is GetType(String))
        Dim boolPrimaryKeyIsInteger As Boolean = (typePrimaryKeyType Is GetType(Integer))
        If boolPrimaryKeyIsInteger = False AndAlso boolPrimaryKeyIsString = False Then
            strError = "The Primary Key is neither Integer nor String"
            Return strError
        End If

        Dim dtImported As DataTable = ImportFromExcel_ImportedDataTable

        Dim dtPreview As New DataTable

        ' Column order here sets the Excel column numbers used for formatting: key, AnyErrors,
        ' AnyChanges, the preview-only columns, one group per imported column, then ErrorMessage.
        dtPreview.Columns.Add(strPrimaryKeyColumnName, typePrimaryKeyType)
        dtPreview.Columns.Add("AnyErrors", GetType(Boolean))
        dtPreview.Columns.Add("AnyChanges", GetType(Boolean))

        For Each strColumnName As String In lstColumnsToPreview
            dtPreview.Columns.Add(strColumnName, dtSchema.Columns(strColumnName).DataType)
        Next

        For Each strColumnName As String In lstColumnsToImport
            ' Integer-enum properties get five columns: the stored integer, its display text, the
            ' change flag, the spreadsheet text and its mapped integer; other columns get Old,
            ' Changed and New in the table's own type.
            If VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.PropertyIsIntegerEnum(strColumnName) Then
                dtPreview.Columns.Add(strColumnName & "_OldInt", GetType(Integer))
                dtPreview.Columns.Add(strColumnName & "_OldText", GetType(String))
                dtPreview.Columns.Add(strColumnName & "_Changed", GetType(Boolean))
                dtPreview.Columns.Add(strColumnName & "_NewText", GetType(String))
                dtPreview.Columns.Add(strColumnName & "_NewInt", GetType(Integer))

            Else
                dtPreview.Columns.Add(strColumnName & "_Old", dtSchema.Columns(strColumnName).DataType)
                dtPreview.Columns.Add(strColumnName & "_Changed", GetType(Boolean))
                dtPreview.Columns.Add(strColumnName & "_New", dtSchema.Columns(strColumnName).DataType)

            End If

        Next

        dtPreview.Columns.Add("ErrorMessage", GetType(String))

        Dim intRowsPassed As Integer = 1

        For Each dr As DataRow In dtImported.Rows

            Dim drNew As DataRow = dtPreview.NewRow

            Dim intRecordPrimaryKey As Integer = 0
            Dim strRecordPrimaryKey As String = String.Empty

            Dim rowTarget As DataRow = Nothing

            '' Find a Matching row in the DT

            If boolPrimaryKeyIsInteger Then
                ' A key that reads as 0 makes the loop skip the imported row entirely, so blank
                ' spreadsheet rows leave no line in the preview; the string branch does the same
                ' for an empty key.
                intRecordPrimaryKey = SwDataRow.GetIntegerValue(dr, strPrimaryKeyColumnName, 0, 0)

                If intRecordPrimaryKey = 0 Then
                    Continue For
                End If

                intRowsPassed = intRowsPassed + 1
                drNew.Item(strPrimaryKeyColumnName) = intRecordPrimaryKey

                rowTarget = ltTargetLookupTable.FindRow(strPrimaryKeyColumnName, intRecordPrimaryKey, strError)

                If rowTarget Is Nothing Then
                    ' A key with no match in the table flags the row and jumps to NEXT_ROW, so it
                    ' still enters the preview but holds only its key and no compared values.
                    ImportFromExcel_GeneratePreview_SetError(drNew, "Unable to find Source row with Primary Key (" & strPrimaryKeyColumnName & ") = " & intRecordPrimaryKey.ToString)
                    GoTo NEXT_ROW

                End If

            ElseIf boolPrimaryKeyIsString Then
                strRecordPrimaryKey = SwDataRow.GetStringValue(dr, strPrimaryKeyColumnName, "", "")

                If strRecordPrimaryKey = String.Empty Then
                    Continue For
                End If

                intRowsPassed = intRowsPassed + 1
                drNew.Item(strPrimaryKeyColumnName) = strRecordPrimaryKey

                rowTarget = ltTargetLookupTable.FindRow(strPrimaryKeyColumnName, strRecordPrimaryKey, strError)

                If rowTarget Is Nothing Then
                    ImportFromExcel_GeneratePreview_SetError(drNew, "Unable to find Source row with Primary Key (" & strPrimaryKeyColumnName & ") = " & strRecordPrimaryKey)
                    GoTo NEXT_ROW

                End If

            Else
                System.Diagnostics.Debugger.Break()
            End If

            ' The preview-only columns are filled from the table row, giving current database
            ' values as context beside the changes.
            SwDataRow.CopyValues(rowTarget, drNew, arrColumnsToCopy, Nothing)

            For Each strColumnName As String In lstColumnsToImport

                If VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.PropertyIsIntegerEnum(strColumnName) Then

                    Dim intOldValue As Integer = SwDataRow.GetIntegerValue(rowTarget, strColumnName, 0, 0)
                    drNew.Item(strColumnName & "_OldInt") = intOldValue
                    Dim strOldText As String = VeltaLiaPzDataTables.Pz_Schema_PropertyValues.FindPropertyDisplayText(strColumnName, intOldValue, "")
                    drNew.Item(strColumnName & "_OldText") = strOldText

                    Dim strNewText As String = SwDataRow.GetStringValue(dr, strColumnName, "", "")
                    drNew.Item(strColumnName & "_NewText") = strNewText

                    ' FindPropertyValue returns -1 for text with no mapping. For example, a stored
                    ' value of 3 and an unmappable text give -1, so the row is flagged with an
                    ' error and its _Changed flag is also set; _NewInt stays empty.
                    Dim intNewValue As Integer = VeltaLiaPzDataTables.Pz_Schema_PropertyValues.FindPropertyValue(strColumnName, strNewText, -1)


                    If intNewValue = -1 Then
                        ImportFromExcel_GeneratePreview_SetError(drNew, "Ther are column values that could not be mapped")
                        drNew.Item(strColumnName & "_NewText") = "Unable to convert value '" & strNewText & "'"
                    Else
                        drNew.Item(strColumnName & "_NewInt") = intNewValue
                    End If

                    ' AnyChanges is only ever set together with some column's _Changed flag, which
                    ' the UPDATE builder relies on to produce a non-empty SET list.
                    If intOldValue <> intNewValue Then
                        drNew.Item(strColumnName & "_Changed") = True
                        drNew.Item("AnyChanges") = True
                    End If

                Else
                    SwDataRow.CopyValue(rowTarget, drNew, strColumnName, strColumnName & "_Old")
                    SwDataRow.CopyValue(dr, drNew, strColumnName, strColumnName & "_New")

                    ' Non-enum columns are copied into the Old and New slots and compared without
                    ' special flags; any difference marks both the column and the row as changed.
                    If SwDataRow.CompareValues(rowTarget, dr, strColumnName, strColumnName, SwDataRow.CompareValuesFlags.None) = False Then
                        drNew.Item(strColumnName & "_Changed") = True
                        drNew.Item("AnyChanges") = True

                    End If

                End If

            Next

' Rows that jumped here after a failed key lookup are still added, so the preview shows them with
' their error.
NEXT_ROW:

            dtPreview.Rows.Add(drNew)

        Next

        ' The preview-only enum columns are handled after all rows are built; an error here
        ' returns before any state is stored.
        strError = ReplaceEnumValueColumns(dtPreview, lstColumnsToPreview, Nothing)

        If strError <> String.Empty Then
            Return strError
        End If

        ' These two fields are what ImportFromExcel_UpdateDatabase reads; they are replaced only
        ' once the preview table is complete.
        ImportFromExcel_PreviewDataTable = dtPreview
        ImportFromExcel_ImportColumnList = lstColumnsToImport

        '' Create an Excel file to preview the Changes
        Dim strTempPreviewFileName As String = SwFile.TempFileGetName(SwFile.ApplicationPathWithTrailingSlash & "Temp", "PzImportPreview") & ".csv"


        ' The preview is written to a temporary CSV name under the application's Temp folder and
        ' opened in Excel. If this fails, the new preview is already stored but the update button
        ' is not enabled by this call.
        Dim wbPreview As Excel.Workbook = SwExcel.Application.OpenWorkbookFromDataTable(dtPreview, strTempPreviewFileName, String.Empty, True, strError)

        If wbPreview Is Nothing Then
            Return strError
        End If

        Dim wsPreview As Excel.Worksheet = SwExcel.Workbook.GetActiveWorksheet(wbPreview)

        wsPreview.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        ' Row 1 holds the column headers, repeated on each printed page, so data rows start at
        ' Excel row 2.
        wsPreview.PageSetup.PrintTitleRows = "$1:$1"
        wsPreview.PageSetup.PrintGridlines = True

        ''Get a dictionary of columns

        ''Center align the IntegerColumns
        Dim lstIntegerColumnOrdinals As New List(Of Integer)
        Dim dictImportColumns As New Dictionary(Of String, ImportFromExcel_ColumnRange)
        ' Maps each imported property to the Excel columns of its group. For example, if the key,
        ' AnyErrors, AnyChanges and one preview column take ordinals 0 to 3, an imported non-enum
        ' Size has ordinals 4 to 6, which become Excel columns 5 to 7 because worksheet columns
        ' count from 1.
        For Each strPropertyName As String In lstColumnsToImport

            Dim boolPropertyIsIntegerEnum As Boolean = VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.PropertyIsIntegerEnum(strPropertyName)

            For Each dcColumn As DataColumn In dtPreview.Columns
                ' Columns are matched by this property name plus an underscore and one of the
                ' Old/New group suffixes, so a previewed column such as Size_Max stays out of
                ' the range of an imported Size.
                If dcColumn.ColumnName.StartsWith(strPropertyName & "_") AndAlso Array.IndexOf(New String() {"Old", "New", "Changed", "OldInt", "OldText", "NewText", "NewInt"}, dcColumn.ColumnName.Substring(strPropertyName.Length + 1)) >= 0 Then

                    ' Every imported property got columns above, so each one receives an entry
                    ' here and the dictionary lookup below always finds it.
                    If dictImportColumns.ContainsKey(strPropertyName) = False Then
                        dictImportColumns.Add(strPropertyName, New ImportFromExcel_ColumnRange)
                    End If

                    dictImportColumns(strPropertyName).AddColumnToRange(dcColumn.Ordinal + 1)

                    ' Among the group suffixes only OldInt and NewInt end in "Int", so only the
                    ' integer columns of enum groups are centred.
                    If dcColumn.ColumnName.EndsWith("Int") Then
                        lstIntegerColumnOrdinals.Add(dcColumn.Ordinal + 1)
                    End If

                End If
            Next

        Next


        For Each intColumnOrdinal As Integer In lstIntegerColumnOrdinals
            SwExcel.Range.CenterColumn(wsPreview, intColumnOrdinal)
        Next

        SwProgressBar.Reset(pbStatus, dtPreview.Rows.Count)

        For intDataRow As Integer = 1 To dtPreview.Rows.Count
            Dim drPreview As DataRow = dtPreview.Rows(intDataRow - 1)
            ' Preview row n lands on Excel row n + 1 because the header takes row 1.
            Dim intExcelRow As Integer = intDataRow + 1

            SwProgressBar.IncrementValue(pbStatus)

            For Each strPropertyName As String In lstColumnsToImport

                ' Only groups whose _Changed flag is set are coloured, across all their columns
                ' from ColumnMin to ColumnMax.
                If SwDataRow.GetBooleanValue(drPreview, strPropertyName & "_Changed") Then
                    Dim impcol As ImportFromExcel_ColumnRange = dictImportColumns(strPropertyName)

                    Dim rg As Excel.Range = SwExcel.Range.GetRange(wsPreview, intExcelRow, impcol.ColumnMin, intExcelRow, impcol.ColumnMax)

                    rg.Font.ColorIndex = 5
                    rg.Font.Bold = True
                End If
            Next

            ' Error rows are coloured after the change highlighting, so on such rows the whole-row
            ' colour replaces the group colour.
            If SwDataRow.GetBooleanValue(drPreview, "AnyErrors") Then
                Dim rg As Excel.Range = SwExcel.Range.GetRangeOfRows(wsPreview, intExcelRow, intExcelRow)
                rg.Font.ColorIndex = 3
                rg.Font.Bold = True
            End If
        Next

        ' Enabling the update only here ties it to a preview that was fully built, stored and
        ' displayed.
        btnImportFromExcel_Update.Enabled = True

        Return strError

    End Function


    Private Sub btnImportFromExcel_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportFromExcel_Update.Click

        HourglassOn(Me)

        Dim strError As String = ImportFromExcel_UpdateDatabase()

        HourglassOff(Me)

        ' ShowError receives the result of the update, an empty string when it succeeded.
        ShowError(strError)

    End Sub

    ''' <summary>
    ''' Builds one UPDATE per preview row that has changes and no errors, assigning only the columns
    ''' whose _Changed flag is true, and appends each command to txtOutput.
    ''' </summary>
    Private Function ImportFromExcel_UpdateDatabase() As String

        Dim strError As String = String.Empty
        Dim strCommand As String = String.Empty

        Dim lstFields As List(Of String) = ImportFromExcel_ImportColumnList
        Dim dtPreview As DataTable = ImportFromExcel_PreviewDataTable

        Dim strPrimaryKeyColumnName As String = txtImportFromExcel_PrimaryKey.Text

        ' The preview gave the key column the table's key type, which the preview step limited to
        ' Integer or String.
        Dim typePrimaryKey As Type = dtPreview.Columns(strPrimaryKeyColumnName).DataType
        Dim boolPrimaryKeyIsString As Boolean = (typePrimaryKey Is GetType(String))
        Dim boolPrimaryKeyIsInteger As Boolean = (typePrimaryKey Is GetType(Integer))

        SwProgressBar.Reset(pbStatus, dtPreview.Rows.Count)
        txtOutput.Clear()

        For Each drRow As DataRow In dtPreview.Rows

            SwProgressBar.IncrementValue(pbStatus)

            Dim boolAnyErrors As Boolean = SwDataRow.GetBooleanValue(drRow, "AnyErrors")
            Dim boolAnyChanges As Boolean = SwDataRow.GetBooleanValue(drRow, "AnyChanges")

            If boolAnyErrors OrElse boolAnyChanges = False Then
                Continue For
            End If

            ' The table name comes from the combo box selection at the time of the update; the
            ' stored preview carries no table name of its own.
            strCommand = "UPDATE " & cbxImportFromExcel_ToTableName.SelectedItem.ToString() & " SET "
            Dim boolAnySet As Boolean = False

            For Each strColumnName As String In lstFields

                If SwDataRow.GetBooleanValue(drRow, strColumnName & "_Changed") Then
                    ' boolAnySet puts ", " before every assignment except the first; for example,
                    ' changed Size and Rating give "SET Size = ..., Rating = ...".
                    If boolAnySet Then
                        strCommand = strCommand & ", "
                    Else
                        boolAnySet = True
                    End If

                    If VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.PropertyIsIntegerEnum(strColumnName) Then

                        ' Enum columns write the mapped integer from _NewInt, read as 0 if that
                        ' column is empty.
                        strCommand = strCommand & strColumnName & " = " & SwDataRow.GetIntegerValue(drRow, strColumnName & "_NewInt", 0, 0).ToString
                    Else

                        Dim strColumnNameNew As String = strColumnName & "_New"
                        Dim typeNew As Type = dtPreview.Columns(strColumnNameNew).DataType

                        strCommand = strCommand & strColumnName & " = "

                        ' String, Integer, Double and Date new values are rendered through their
                        ' typed readers; a value of any other type is rendered as it is.
                        If typeNew Is GetType(String) Then
                            strCommand = strCommand & SwString.StrSqlParam(SwDataRow.GetStringValue(drRow, strColumnNameNew, "", ""), True)
                        ElseIf typeNew Is GetType(Integer) Then
                            strCommand = strCommand & SwString.StrSqlParam(SwDataRow.GetIntegerValue(drRow, strColumnNameNew, 0, 0), True)
                        ElseIf typeNew Is GetType(Double) Then
                            strCommand = strCommand & SwString.StrSqlParam(SwDataRow.GetDoubleValue(drRow, strColumnNameNew, 0.0, 0.0), True)
                        ElseIf typeNew Is GetType(Date) Then
                            ' Dates go through the same helper but with a different argument
                            ' pattern from the other types.
                            strCommand = strCommand & SwString.StrSqlParam(SwDataRow.GetDateValue(drRow, strColumnNameNew), False, True)
                        Else
                            strCommand = strCommand & SwString.StrSqlParam(drRow.Item(strColumnNameNew), True)
                        End If

                    End If

                End If
            Next

            strCommand = strCommand & " WHERE " & strPrimaryKeyColumnName & " = "
            ' Any key that is not a string is read as an integer, matching the two key types the
            ' preview allows.
            If boolPrimaryKeyIsString Then
                strCommand = strCommand & SwString.StrSqlParam(SwDataRow.GetStringValue(drRow, strPrimaryKeyColumnName, "", ""), True)
            Else
                strCommand = strCommand & SwString.StrSqlParam(SwDataRow.GetIntegerValue(drRow, strPrimaryKeyColumnName, 0, 0), True)
            End If

            txtOutput.AppendText(strCommand & vbCrLf)

        Next

        Return strError

    End Function

    ''' <summary>
    ''' Each step runs only if every earlier step returned an empty string; the first error jumps to
    ''' IMPORT_DONE. The schema initialization comes first, and the workbook load fills the Ixvoto
    ''' fields before the import steps run.
    ''' </summary>
    Private Sub btnImportIxvoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportIxvoto.Click

        Dim strError As String = String.Empty

        txtOutput.Clear()

        ' Warnings gathered by the three sub-table imports are shown whether the run finished or
        ' stopped on an error.
        Dim mlWarnings As New SwMessageCollection

        SetStatusText("Initializing Schema indicies...", False, False)
        strError = VeltaLiaPzDataTables.Initialize(Me.PzConnection(), VeltaLiaPzDataTables.InitializeFlags.Schema, False)
        If strError <> String.Empty Then GoTo IMPORT_DONE

        SetStatusText("-- Loading Ixvoto Data Tables --", False, True)
        strError = LoadIxvotoDataTables()
        If strError <> String.Empty Then GoTo IMPORT_DONE

        SetStatusText("-- Importing Ixvoto Parts --", False, True)
        strError = ImportIxvotoParts()
        If strError <> String.Empty Then GoTo IMPORT_DONE

        SetStatusText("-- Importing Ixvoto ValveBodies --", False, True)
        strError = ImportIxvotoValveBodies(mlWarnings)
        If strError <> String.Empty Then GoTo IMPORT_DONE

        SetStatusText("-- Importing Ixvoto Actuators --", False, True)
        strError = ImportIxvotoActuators(mlWarnings)
        If strError <> String.Empty Then GoTo IMPORT_DONE

        SetStatusText("-- Importing Ixvoto Valve Assemblies --", False, True)
        strError = ImportIxvotoValveAssemblies(mlWarnings)
        If strError <> String.Empty Then GoTo IMPORT_DONE

IMPORT_DONE:

        If strError <> String.Empty Then
            SetStatusText(strError, True, False)
            System.Windows.Forms.MessageBox.Show(strError)
        Else
            SetStatusText("Done", True, False)
            System.Windows.Forms.MessageBox.Show("Done")
        End If

        If mlWarnings.Count > 0 Then
            ' The log is written under the application's Temp folder and displayed when there is
            ' at least one warning.
            mlWarnings.ShowMessageLog(SwFile.ApplicationPathWithTrailingSlash & "Temp\Import Warnings.txt", "", False, "Display Messages", False)
        End If

    End Sub


    ''' <summary>
    ''' Loads the four supplier workbooks into the Ixvoto fields. A failure returns at once, and
    ''' the fields after it keep whatever they held before.
    ''' </summary>
    Private Function LoadIxvotoDataTables() As String

        Dim strError As String = String.Empty
        Dim strSelectQuery As String = String.Empty

        SetStatusText("Querying Parts...", False, False)

        ' optImportTAC chooses between two parts workbooks; the other three workbooks have fixed
        ' names, and all of them sit under IxvotoXlsPath().
        Dim strXlsTable As String = SwString.IIf(optImportTAC.Checked, "Pz-Ixvoto-Parts.xls", "Ixvoto-Parts.xls")
        Dim ds As New SwDbConnection(IxvotoXlsPath() & strXlsTable)
        ' Each worksheet is queried by name with a trailing $; rows with an empty MfgPartNumber or
        ' Import cell are left out, and the rest are sorted by MfgPartNumber.
        strSelectQuery = "SELECT * FROM [Parts$] WHERE MfgPartNumber <> '' AND Import <> '' ORDER BY MfgPartNumber"
        Dim dtParts As DataTable = ds.ExecuteDataTable(strSelectQuery, strError)

        If dtParts Is Nothing Then
            Return strError
        Else
            IxvotoParts = dtParts
        End If

        SetStatusText("Querying Valve Bodies...", False, False)

        ds = New SwDbConnection(IxvotoXlsPath() & "Ixvoto-ValveBodies.xls")
        strSelectQuery = "SELECT * FROM [Valve Bodies$] WHERE MfgPartNumber <> '' AND Import <> '' ORDER BY MfgPartNumber"
        Dim dtValveBodies As DataTable = ds.ExecuteDataTable(strSelectQuery, strError)

        If dtValveBodies Is Nothing Then
            Return strError
        Else
            IxvotoValveBodies = dtValveBodies
        End If

        SetStatusText("Querying Actuators...", False, False)

        ds = New SwDbConnection(IxvotoXlsPath() & "Ixvoto-Actuators.xls")
        strSelectQuery = "SELECT * FROM [Actuators$] WHERE MfgPartNumber <> '' AND Import <> '' ORDER BY MfgPartNumber"
        Dim dtActuators As DataTable = ds.ExecuteDataTable(strSelectQuery, strError)

        If dtActuators Is Nothing Then
            Return strError
        Else
            IxvotoActuators = dtActuators
        End If

        SetStatusText("Querying Valve Assemblies...", False, False)

        ds = New SwDbConnection(IxvotoXlsPath() & "Ixvoto-ValveAssemblies.xls")
        strSelectQuery = "SELECT * FROM [Valve Assemblies$] WHERE MfgPartNumber <> '' AND Import <> '' ORDER BY MfgPartNumber"
        Dim dtValveAssemblies As DataTable = ds.ExecuteDataTable(strSelectQuery, strError)

        If dtValveAssemblies Is Nothing Then
            Return strError
        Else
            IxvotoValveAssemblies = dtValveAssemblies
        End If

        Return strError

    End Function


    ''' <summary>
    ''' Builds one sub-table in memory from dtSubRecords and inserts it in a single bulk copy,
    ''' returning an empty string on success. Records whose part number has no PartUID are skipped
    ''' with a warning; a copy failure returns at once, so nothing of that table is inserted.
    ''' </summary>
    Private Function ImportSubTable(ByVal pzTable As VeltaLiaPzDataTable, ByVal strImportSource As String, ByVal dtSubRecords As DataTable, ByVal strColumnsToCopy As String(), ByVal strColumnsToMap As String(), ByVal ltPartNumberToPartUID As SwLookupTable, ByRef mlWarnings As SwMessageCollection) As String

        Dim strError As String = String.Empty

        ' An ID of 0 means the import source could not be resolved, and the error text is
        ' returned.
        Dim intImportSourceID As Integer = VeltaLiaPzDataTables.Pz_Schema_ImportSources.GetImportSourceID(Me.PzConnection(), strImportSource, strError)

        If intImportSourceID = 0 Then
            Return strError
        End If

        Dim strSubTableCaption As String = pzTable.PzTableDisplayName
        Dim strSubTableQlibClassName As String = pzTable.PzTableQlibClassName
        Dim strSubTableDatabaseTableName As String = pzTable.PzDatabaseTableName

        '' Create the table in memory
        Dim dataTableSub As DataTable = pzTable.PzCreateDataTable()

        SetStatusText("Building " & strSubTableCaption & " sub-table in memory...", False, False)

        ''Add Records to the Sub Table in memory
        For Each partsRecord As DataRow In dtSubRecords.Rows
            Dim rowSub As DataRow

            rowSub = dataTableSub.NewRow()

            Dim partRecordMfgPartNumber As String = SwDataRow.GetStringValue(partsRecord, "MfgPartNumber", "", "")
            ' The part number is looked up in ltPartNumberToPartUID, and the PartUID stored on the
            ' sub-record comes from the row it finds.
            Dim partRecordPartsRow As DataRow = ltPartNumberToPartUID.FindRow("MfgPartNumber", partRecordMfgPartNumber, strError)


            If partRecordPartsRow Is Nothing Then
                mlWarnings.AddMessage(strSubTableCaption & ": MfgPartNumber='" & partRecordMfgPartNumber & "': Cannot find PartUID (sub-table record not added)", SwMessageType.Warning, 0, 0)
                Continue For
            End If

            Dim intPartUID As Integer = SwDataRow.GetIntegerValue(partRecordPartsRow, "PartUID", 0, 0)

            rowSub("PartUID") = intPartUID

            rowSub("ImportSourceID") = intImportSourceID

            ' A failed copy discards every row built so far, because the bulk insert below is
            ' never reached.
            strError = SwDataRow.CopyValues(partsRecord, rowSub, strColumnsToCopy, Nothing)
            If strError <> String.Empty Then
                strError = "Unable to copy values into table '" & strSubTableCaption & "': " & strError
                Return strError
            End If

            '' Lookup values from the columns to map
            For Each strColumnToMap As String In strColumnsToMap

                Dim strColumnToMapFrom As String = strColumnToMap
                Dim strColumnToMapTo As String = strColumnToMap

                ' A mapping entry of the form "From:To" reads the spreadsheet column before the
                ' colon and looks up and stores the value under the property after it; an entry
                ' without a colon uses the same name for both.
                If strColumnToMapFrom.Contains(":") Then
                    strColumnToMapTo = SwString.StrRightAfterString(strColumnToMapFrom, ":")
                    strColumnToMapFrom = SwString.StrLeftBeforeString(strColumnToMapFrom, ":", "")

                End If

                Dim strPropertyTextFrom As String = SwDataRow.GetStringValue(partsRecord, strColumnToMapFrom, "", "")
                ' Text values are mapped to integers by class name and target property; -1 means
                ' no mapping, so a warning is logged, the column is left unset and the record is
                ' still added.
                Dim intPropertyValue As Integer = VeltaLiaPzDataTables.Pz_Schema_PropertyValues.FindPropertyValue(strSubTableQlibClassName, strColumnToMapTo, strPropertyTextFrom, -1)

                If intPropertyValue = -1 Then
                    mlWarnings.AddMessage(strSubTableCaption & ": MfgPartNumber='" & partRecordMfgPartNumber & "': Property '" & strColumnToMapFrom & "': Cannot map value '" & strPropertyTextFrom & "'", SwMessageType.Warning, 0, 0)
                Else
                    rowSub(strColumnToMapTo) = intPropertyValue
                End If

            Next

            ' CalculateValues runs after the copies and mappings so it sees the final values; its
            ' error is only recorded as a warning.
            Dim strCalculateError As String = pzTable.CalculateValues(rowSub)
            If strCalculateError <> String.Empty Then
                mlWarnings.AddMessage(strSubTableCaption & ": MfgPartNumber='" & partRecordMfgPartNumber & "': " & strCalculateError, SwMessageType.Warning, 0, 0)
            End If

            dataTableSub.Rows.Add(rowSub)

        Next

        SetStatusText("Bulk Inserting " & strSubTableCaption & " sub-records...", False, False)

        ' All rows reach the database table named by PzDatabaseTableName in this one bulk copy,
        ' and nothing is inserted before it.
        strError = SwSqlBulkCopy.PerformBulkCopy(dataTableSub, Me.PzConnection(), strSubTableDatabaseTableName, Nothing, SqlBulkCopyOptions.Default)

        If strError <> String.Empty Then
            Return strError
        End If

        Return strError

    End Function


End Class
