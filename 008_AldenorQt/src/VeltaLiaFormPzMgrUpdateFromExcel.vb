' Updates rows of a parts database table from the rows of an Excel worksheet, matching them on the
' table's primary key. Initialize loads the schema and the list of importable tables. Choosing a
' workbook fills the worksheet list, and Get Column List reads the whole sheet into
' ImportedDataTable and offers the destination columns for preview and the shared columns for
' import. Generate Preview compares each sheet row with the current database row, opens the result
' in Excel with changes highlighted, and stores the run in Params. Update Table then sends one
' UPDATE per changed, error-free row, or only lists the SQL. Changing the workbook, sheet or table
' clears the preview and disables Update.
Imports Aldenor.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Qt.Pz
Imports Aldenor.Qt.UI.Application
Imports Excel = Microsoft.Office.Interop.Excel

Public Class VeltaLiaFormPzMgrUpdateFromExcel
    ''' <summary>
    ''' Holds everything one preview run derives. GeneratePreview builds a fresh instance and stores
    ''' it in Params only once the preview workbook has opened, so UpdateDatabase works from the
    ''' same column lists and preview table the user saw.
    ''' </summary>
    Private Class GeneratePreviewParams
        Public PrimaryKeyColumnName As String = String.Empty
        Public PrimaryKeyType As Type
        ''' <summary>
        ''' Chooses between Integer and String key handling, both for the lookup in
        ''' GeneratePreviewRow and for the WHERE clause in UpdateDatabase.
        ''' </summary>
        Public PrimaryKeyDataType As VeltaLiaPzMgr.PrimaryKeyDataType
        Public PreviewColumnsList As New List(Of String)
        Public ImportColumnsList As New List(Of String)
        ''' <summary>
        ''' Array copy of PreviewColumnsList, in the form SwDataRow.CopyValues takes.
        ''' </summary>
        Public PreviewColumnsArray() As String
        Public PzLookupTable As SwLookupTable
        Public PreviewDataTable As DataTable
        ''' <summary>
        ''' Starts at 1 for the header row and is advanced once for each sheet row whose key is not
        ''' blank.
        ''' </summary>
        Public ExcelRow As Integer
    End Class

    ''' <summary>
    ''' The whole worksheet as loaded by the last Get Column List. GeneratePreview reuses it and
    ''' does not read the workbook again.
    ''' </summary>
    Private mvarImportedDataTable As DataTable
    Private mvarParams As GeneratePreviewParams

    ''' <summary>
    ''' Must run before the form is used, because the schema it loads backs GetImportableTableList,
    ''' GetPrimaryKey and PropertyIsIntegerEnum. It always returns an empty string.
    ''' </summary>
    Public Function Initialize() As String
        VeltaLiaPzDataTable.PzInitializeAllDataTableClasses()
        VeltaLiaPzDataTables.Initialize(VeltaLiaPzMgr.PzConnection, _
            VeltaLiaPzDataTables.InitializeFlags.Schema, False)
        Dim Ini As SwIniFile = VeltaLiaGlobals.Current.IniFile
        Dim strFolder As String = _
            Ini.ReadEntry("Parts Database Manager", "ImportFromExcelFolderPath")
        ' An empty entry leaves the file picker at its default folder.
        If strFolder <> String.Empty Then
            fnbUpdateFromWorkbook.FolderName = strFolder
        End If

        cbxImportToTableName.Items.AddRange( _
            VeltaLiaPzDataTables.Pz_Schema_Tables.GetImportableTableList.ToArray)
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the error text from GetWorksheetList, or an empty string on success.
    ''' </summary>
    Private Function PopulateWorksheetName() As String
        Dim Result As String = String.Empty
        Dim strWorksheetNames As List(Of String) = _
                SwExcel.Application.GetWorksheetList( _
                fnbUpdateFromWorkbook.FileName, Result)
        ' On failure the list is Nothing, Result carries the message, and the worksheet list is
        ' left empty.
        cbxUpdateFromWorksheetName.Items.Clear()
        If strWorksheetNames Is Nothing Then GoTo ExitProc

        ' A blank entry at index 0 is selected by default, so EnableDisableControls keeps Get
        ' Column List disabled until a real sheet (index 1 or above) is chosen.
        cbxUpdateFromWorksheetName.Items.Add(String.Empty)
        For Each strWorksheetName As String In strWorksheetNames
            cbxUpdateFromWorksheetName.Items.Add(strWorksheetName)
        Next strWorksheetName
        cbxUpdateFromWorksheetName.SelectedIndex = 0

ExitProc:
        Return Result
    End Function

    ''' <summary>
    ''' Index 0 is the blank worksheet entry, so a real sheet and any table are both required.
    ''' </summary>
    Private Sub EnableDisableControls()
        btnGetColumnList.Enabled = _
            cbxUpdateFromWorksheetName.SelectedIndex > 0 AndAlso _
            cbxImportToTableName.SelectedIndex >= 0
    End Sub

    ''' <summary>
    ''' The workbook's folder is saved so that the next Initialize opens the picker there.
    ''' </summary>
    Private Sub fnbUpdateFromWorkbook_FileNameChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fnbUpdateFromWorkbook.FileNameChanged
        Dim strResult As String = PopulateWorksheetName()
        ClearPreview()
        EnableDisableControls()
        SwMessageBox.ShowError(strResult)
        Dim Ini As SwIniFile = VeltaLiaGlobals.Current.IniFile
        Ini.WriteEntry("Parts Database Manager", "ImportFromExcelFolderPath", _
            SwFile.FileSpecGetParent(fnbUpdateFromWorkbook.FileName))
    End Sub

    Private Sub cbxImportToTableName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxImportToTableName.SelectedIndexChanged
        ' txtPrimaryKey is the key column name that GetColumnList, GeneratePreview and
        ' UpdateDatabase all read.
        txtPrimaryKey.Text = _
            VeltaLiaPzDataTables.Pz_Schema_Tables.GetPrimaryKey(cbxImportToTableName.SelectedItem.ToString)

        ClearPreview()
        EnableDisableControls()
    End Sub

    Private Sub cbxUpdateFromWorksheetName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxUpdateFromWorksheetName.SelectedIndexChanged
        ClearPreview()
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' On failure both column lists are cleared, so a preview cannot be built from stale lists.
    ''' </summary>
    Private Sub btnGetColumnList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetColumnList.Click
        SwForm.HourglassOn(Me)
        Dim Result As String = GetColumnList()
        If Result <> String.Empty Then ClearColumnLists()
        SwForm.HourglassOff(Me)
        SwMessageBox.ShowError(Result)
    End Sub

    ''' <summary>
    ''' Opens the workbook as a database and selects the whole sheet, whose name gets a trailing $
    ''' as Excel worksheets are named in SQL queries. ImportedDataTable is overwritten with whatever
    ''' ExecuteDataTable returns, and its error text is passed back.
    ''' </summary>
    Private Function LoadImportDataTable() As String
        Dim Result As String = String.Empty
        Dim strSql As String = String.Empty
        Dim dbImport As SwDbConnection = _
            New SwDbConnection(fnbUpdateFromWorkbook.FileName)
        strSql = _
            "SELECT * FROM [" & cbxUpdateFromWorksheetName.SelectedItem.ToString & _
            "$]"
        ImportedDataTable = dbImport.ExecuteDataTable(strSql, Result)
        If ImportedDataTable Is Nothing Then GoTo ExitProc

ExitProc:
        Return Result
    End Function

    Private Sub ClearColumnLists()
        lbxColumnsToPreview.Items.Clear()
        lbxColumnsToImport.Items.Clear()
    End Sub

    ''' <summary>
    ''' TOP(0) returns the destination table's columns without any rows. The sheet is then loaded,
    ''' and the columns that the table and the sheet share become the import candidates. Every
    ''' destination column is offered for preview. The key check looks at the imported sheet: if it
    ''' lacks the key column, Generate Preview and Update Table are disabled, but the lists are
    ''' still filled.
    ''' </summary>
    Private Function GetColumnList() As String
        Dim Result As String = String.Empty
        Dim strSql As String = String.Empty
        Dim strTableName As String = cbxImportToTableName.SelectedItem.ToString
        strSql = "SELECT TOP(0) * FROM [" & strTableName & "]"
        Dim dtDestination As DataTable = _
            VeltaLiaPzMgr.PzConnection.ExecuteDataTable(strSql, Result)
        If dtDestination Is Nothing Then GoTo ExitProc

        Result = LoadImportDataTable()
        If Result <> String.Empty Then GoTo ExitProc

        Dim dtImported As DataTable = ImportedDataTable
        Dim collColumnList As List(Of String) = _
            SwDataTable.GetIntersectingColumnList(dtDestination, dtImported)
        Dim strPrimaryKeyName As String = txtPrimaryKey.Text
        If Not dtImported.Columns.Contains(strPrimaryKeyName) Then
            VeltaLiaMessageBox.ShowError( _
                "The desintation table does not include the Primary Key")
            btnGeneratePreview.Enabled = False
            btnUpdateTable.Enabled = False
        Else
            btnGeneratePreview.Enabled = True
        End If

        ' The preview list offers every destination column, including the key and the import
        ' columns. GeneratePreview later removes that overlap.
        lbxColumnsToPreview.Items.Clear()
        lbxColumnsToPreview.Items.AddRange( _
            SwDataTable.GetColumnsAsStringList(dtDestination).ToArray)

        lbxColumnsToImport.Items.Clear()
        lbxColumnsToImport.Items.AddRange(collColumnList.ToArray)

        ' An empty shared column list is only reported. Result stays empty, so the caller does not
        ' clear the lists.
        If lbxColumnsToImport.Items.Count = 0 Then
            VeltaLiaMessageBox.ShowError( _
                "None of the columns in the import spreadsheet are in the selected " & _
                "Import To Table.")
        End If

ExitProc:
        Return Result
    End Function

    ''' <summary>
    ''' The column lists depend on the workbook, the sheet and the table together, so each of their
    ''' change handlers calls this method. The empty params leave PreviewDataTable as Nothing.
    ''' </summary>
    Private Sub ClearPreview()
        Params = New GeneratePreviewParams
        ClearColumnLists()
        btnUpdateTable.Enabled = False
    End Sub

    Private Sub btnGeneratePreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGeneratePreview.Click
        SwForm.HourglassOn(Me)
        Dim Result As String = GeneratePreview()
        If Result <> String.Empty Then GoTo ExitProc

ExitProc:
        SwForm.HourglassOff(Me)
        SwMessageBox.ShowError(Result)
    End Sub

    ''' <summary>
    ''' Later calls overwrite the message, so a row with several problems shows only the last one.
    ''' </summary>
    Private Sub GeneratePreview_SetError(ByVal drNew As DataRow, ByVal strErrorMessage As String)
        drNew("AnyErrors") = True
        drNew("ErrorMessage") = strErrorMessage
    End Sub

    ''' <summary>
    ''' Builds the preview table, fills one row per keyed sheet row, optionally drops unchanged
    ''' rows, and shows the result in Excel. Params and the Update button are set only if every step
    ''' succeeds.
    ''' </summary>
    Private Function GeneratePreview() As String
        Dim Result As String = String.Empty
        Dim strSql As String = String.Empty
        Dim dtPzLookup As DataTable
        Dim previewParams As GeneratePreviewParams

        previewParams = New GeneratePreviewParams
        With previewParams
            .PrimaryKeyColumnName = txtPrimaryKey.Text
            .PreviewColumnsList = _
                SwCheckedListBox.GetCheckedItemsAsStringList(lbxColumnsToPreview)
            .ImportColumnsList = _
                SwCheckedListBox.GetCheckedItemsAsStringList(lbxColumnsToImport)
        End With
        ' The key gets its own first column, and each import column gets an old/new group, so both
        ' are removed from the preview list to keep every column in one place. Example: checked
        ' preview {PartNo, Desc, Price}, checked import {Price, PartNo}, key PartNo gives preview
        ' {Desc} and import {Price}.
        previewParams.PreviewColumnsList.Remove(previewParams.PrimaryKeyColumnName)
        For Each strPropertyKey As String In previewParams.ImportColumnsList
            previewParams.PreviewColumnsList.Remove(strPropertyKey)
        Next strPropertyKey
        previewParams.ImportColumnsList.Remove(previewParams.PrimaryKeyColumnName)

        previewParams.PreviewColumnsArray = previewParams.PreviewColumnsList.ToArray
        Dim strTableName As String = cbxImportToTableName.SelectedItem.ToString
        strSql = "SELECT * FROM [" & strTableName & "]"
        ' The whole destination table is loaded and wrapped in a SwLookupTable, so each sheet
        ' row's key is found in memory rather than by a query per row.
        dtPzLookup = VeltaLiaPzMgr.PzConnection.ExecuteDataTable(strSql, Result)
        If dtPzLookup Is Nothing Then GoTo ExitProc

        previewParams.PzLookupTable = New SwLookupTable(dtPzLookup, True)
        previewParams.PrimaryKeyDataType = _
            VeltaLiaPzMgr.GetPrimaryKeyDataType(dtPzLookup, previewParams.PrimaryKeyColumnName, _
            previewParams.PrimaryKeyType, Result)

        ' Any key type whose enum value is below Integer ends the preview, and the message set by
        ' GetPrimaryKeyDataType is returned.
        If previewParams.PrimaryKeyDataType < VeltaLiaPzMgr.PrimaryKeyDataType.Integer Then GoTo ExitProc

        Dim dtImport As DataTable = ImportedDataTable
        Dim dtPreview As DataTable = New DataTable
        previewParams.PreviewDataTable = dtPreview
        ' Column layout: key, AnyErrors, AnyChanges, the preview columns, one group per import
        ' column, then ErrorMessage last. Preview and old/new columns take the database column's
        ' type.
        dtPreview.Columns.Add(previewParams.PrimaryKeyColumnName, previewParams.PrimaryKeyType)
        dtPreview.Columns.Add("AnyErrors", GetType(Boolean))
        dtPreview.Columns.Add("AnyChanges", GetType(Boolean))
        For Each strPropertyKey As String In previewParams.PreviewColumnsList
            dtPreview.Columns.Add(strPropertyKey, _
                dtPzLookup.Columns(strPropertyKey).DataType)
        Next strPropertyKey
        ' For an integer enum property, the database holds a code and the sheet holds display
        ' text. Its group is therefore five columns, for example Status_OldInt, Status_OldText,
        ' Status_Changed, Status_NewText and Status_NewInt. Other columns get _Old, _Changed and
        ' _New.
        For Each strImportPropertyKey As String In previewParams.ImportColumnsList
            If VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.PropertyIsIntegerEnum( _
                strImportPropertyKey) Then
                dtPreview.Columns.Add(strImportPropertyKey & "_OldInt", GetType(Integer))
                dtPreview.Columns.Add(strImportPropertyKey & "_OldText", GetType(String))
                dtPreview.Columns.Add(strImportPropertyKey & "_Changed", GetType(Boolean))
                dtPreview.Columns.Add(strImportPropertyKey & "_NewText", GetType(String))
                dtPreview.Columns.Add(strImportPropertyKey & "_NewInt", GetType(Integer))
            Else
                dtPreview.Columns.Add(strImportPropertyKey & "_Old", _
                    dtPzLookup.Columns(strImportPropertyKey).DataType)
                dtPreview.Columns.Add(strImportPropertyKey & "_Changed", GetType(Boolean))
                dtPreview.Columns.Add(strImportPropertyKey & "_New", _
                    dtPzLookup.Columns(strImportPropertyKey).DataType)
            End If
        Next strImportPropertyKey
        dtPreview.Columns.Add("ErrorMessage", GetType(String))

        ' Row 1 is the sheet's header row.
        previewParams.ExcelRow = 1
        For Each drImport As DataRow In dtImport.Rows
            GeneratePreviewRow(previewParams, drImport)
        Next drImport

        ' Enum translation is applied to the plain preview columns only. The import enum columns
        ' already carry their own _OldText and _NewText.
        Result = VeltaLiaPzMgr.ReplaceEnumValueColumns(dtPreview, previewParams.PreviewColumnsList)
        If Result <> String.Empty Then GoTo ExitProc

        ' Rows to drop are collected first and deleted afterwards, so the Rows collection is not
        ' changed while it is being enumerated. AcceptChanges then removes the deleted rows, so
        ' the row indexes used by GeneratePreviewWorkbook cover only the rows that remain.
        If chkOnlyPreviewChangedRecords.Checked Then
            Dim collRowsToBeDeleted As New List(Of DataRow)
            For Each drPreview As DataRow In dtPreview.Rows
                If Not SwDataRow.GetBooleanValue(drPreview, "AnyChanges") AndAlso _
                        Not SwDataRow.GetBooleanValue(drPreview, "AnyErrors") Then
                    collRowsToBeDeleted.Add(drPreview)
                End If
            Next drPreview
            For Each drPreview As DataRow In collRowsToBeDeleted
                drPreview.Delete()
            Next drPreview
            dtPreview.AcceptChanges()
        End If

        Result = GeneratePreviewWorkbook(previewParams)
        If Result <> String.Empty Then GoTo ExitProc

        Params = previewParams
        btnUpdateTable.Enabled = True

ExitProc:
        Return Result
    End Function

    ''' <summary>
    ''' Adds at most one preview row per sheet row. A row with a blank key adds nothing. A key with
    ''' no database match adds a row holding only the key and an error. A matched key copies the
    ''' preview columns and compares every import column.
    ''' </summary>
    Private Sub GeneratePreviewRow(ByVal previewParams As GeneratePreviewParams, _
            ByVal drImport As DataRow)
        Dim strErrorMessage As String = String.Empty
        Dim drNew As DataRow = previewParams.PreviewDataTable.NewRow
        Dim intRecordID As Integer = 0
        Dim strPzNumber As String = String.Empty
        Dim drPzRecord As DataRow = Nothing

        Select Case previewParams.PrimaryKeyDataType
            Case VeltaLiaPzMgr.PrimaryKeyDataType.Integer
                intRecordID = SwDataRow.GetIntegerValue(drImport, previewParams.PrimaryKeyColumnName)
                ' A key of 0 is treated as a blank row, so no preview row is added for it.
                If intRecordID = 0 Then Exit Sub
                previewParams.ExcelRow += 1
                drNew(previewParams.PrimaryKeyColumnName) = intRecordID
                drPzRecord = _
                    previewParams.PzLookupTable.FindRow(previewParams.PrimaryKeyColumnName, intRecordID, _
                        strErrorMessage)
                If drPzRecord Is Nothing Then
                    GeneratePreview_SetError(drNew, "Unable to find Source row with " & _
                        "Primary Key (" & previewParams.PrimaryKeyColumnName & ") = " & _
                        intRecordID.ToString)
                    GoTo ExitProc
                End If
            Case VeltaLiaPzMgr.PrimaryKeyDataType.String
                strPzNumber = SwDataRow.GetStringValue(drImport, previewParams.PrimaryKeyColumnName)
                ' An empty string key is treated as a blank row, just as 0 is for integer keys.
                If strPzNumber = String.Empty Then Exit Sub
                previewParams.ExcelRow += 1
                drNew(previewParams.PrimaryKeyColumnName) = strPzNumber
                drPzRecord = _
                    previewParams.PzLookupTable.FindRow(previewParams.PrimaryKeyColumnName, strPzNumber, _
                        strErrorMessage)
                If drPzRecord Is Nothing Then
                    GeneratePreview_SetError(drNew, "Unable to find Source row with " & _
                        "Primary Key (" & previewParams.PrimaryKeyColumnName & ") = " & _
                        strPzNumber)
                    GoTo ExitProc
                End If
        End Select

        ' Reached only when drPzRecord was found, because both not-found branches jump past this
        ' point.
        SwDataRow.CopyValues(drPzRecord, drNew, previewParams.PreviewColumnsArray)
        For Each strImportColumnName As String In previewParams.ImportColumnsList
            If VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.PropertyIsIntegerEnum(strImportColumnName) Then
                Dim intPropertyValueOld As Integer = _
                    SwDataRow.GetIntegerValue(drPzRecord, strImportColumnName)
                drNew(strImportColumnName & "_OldInt") = intPropertyValueOld
                Dim strPropertyTextOld As String = _
                    VeltaLiaPzDataTables.Pz_Schema_PropertyValues.FindPropertyDisplayText( _
                    strImportColumnName, intPropertyValueOld)
                drNew(strImportColumnName & "_OldText") = strPropertyTextOld

                Dim strPropertyTextNew As String = _
                    SwDataRow.GetStringValue(drImport, strImportColumnName)
                drNew(strImportColumnName & "_NewText") = strPropertyTextNew

                Dim intPropertyValueNew As Integer = VeltaLiaPzDataTables.Pz_Schema_PropertyValues.FindPropertyValue( _
                        strImportColumnName, strPropertyTextNew)
                ' -1 means the sheet text matches no value of the property. The row is flagged as
                ' an error, _NewText is replaced by a message, and _NewInt stays null. The
                ' comparison below then normally marks the column as changed, but UpdateDatabase
                ' skips every row with AnyErrors.
                If intPropertyValueNew = -1 Then
                    GeneratePreview_SetError(drNew, _
                        "Ther are column values that could not be mapped")
                    drNew(strImportColumnName & "_NewText") = _
                        "Unable to convert value '" & strPropertyTextNew & "'"
                Else
                    drNew(strImportColumnName & "_NewInt") = intPropertyValueNew
                End If

                ' The comparison uses integer codes, so sheet text that maps to the current code
                ' counts as no change. Example: old code 2 and sheet text mapping to 2 leave
                ' _Changed unset.
                If intPropertyValueOld <> intPropertyValueNew Then
                    drNew(strImportColumnName & "_Changed") = True
                    drNew("AnyChanges") = True
                End If
            Else

                ' Both raw values are copied for display, and CompareValues between the database
                ' row and the sheet row decides whether the column changed.
                SwDataRow.CopyValue(drPzRecord, drNew, strImportColumnName, _
                    strImportColumnName & "_Old")
                SwDataRow.CopyValue(drImport, drNew, strImportColumnName, _
                    strImportColumnName & "_New")
                If Not SwDataRow.CompareValues(drPzRecord, drImport, _
                        strImportColumnName, strImportColumnName) Then
                    drNew(strImportColumnName & "_Changed") = True
                    drNew("AnyChanges") = True
                End If
            End If
        Next strImportColumnName
ExitProc:
        ' Not-found rows also reach this point through ExitProc, so errors appear in the preview;
        ' only blank-key rows exit before it.
        previewParams.PreviewDataTable.Rows.Add(drNew)

    End Sub

    ''' <summary>
    ''' Tracks the lowest and highest 1-based sheet column of one import column group. 0 means
    ''' unset, so the first column added sets both ends. Example: adding 7, 8 and 9 gives Min 7 and
    ''' Max 9.
    ''' </summary>
    Private Class ColumnRange
        Public ColumnMin As Integer
        Public ColumnMax As Integer
        Public Sub AddColumnToRange(ByVal intColumnNumber As Integer)
            If intColumnNumber < ColumnMin OrElse ColumnMin = 0 Then _
                ColumnMin = intColumnNumber
            If intColumnNumber > ColumnMax OrElse ColumnMax = 0 Then _
                ColumnMax = intColumnNumber
        End Sub
    End Class

    ''' <summary>
    ''' Writes the preview table to a temporary CSV under the application's Temp folder and opens it
    ''' in Excel. It then sets landscape printing with the header row repeated and gridlines,
    ''' centres the integer code columns, and colours the changed groups and the error rows.
    ''' </summary>
    Private Function GeneratePreviewWorkbook(ByVal previewParams As GeneratePreviewParams) As String
        Dim Result As String = String.Empty
        Dim dtPreview As DataTable = previewParams.PreviewDataTable
        Dim strFileName As String = SwFile.TempFileGetName(SwFile.ApplicationPathWithTrailingSlash & "Temp", "PzImportPreview") & ".csv"
        Dim xlBook As Excel.Workbook = _
            SwExcel.Application.OpenWorkbookFromDataTable(dtPreview, strFileName, _
            String.Empty, True, Result)
        If xlBook Is Nothing Then GoTo ExitProc

        Dim xlSheet As Excel.Worksheet = SwExcel.Workbook.GetActiveWorksheet(xlBook)
        xlSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        xlSheet.PageSetup.PrintTitleRows = "$1:$1"
        xlSheet.PageSetup.PrintGridlines = True

        Dim collCenterColumn As New List(Of Integer)

        Dim dctColumnChangeRange As New Dictionary(Of String, ColumnRange)
        For Each strColumnPrefix As String In previewParams.ImportColumnsList
            Dim boolIsEnum As Boolean = _
                VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.PropertyIsIntegerEnum(strColumnPrefix)
            For Each dtColumn As DataColumn In dtPreview.Columns
                ' DataColumn.Ordinal is 0-based while Excel columns start at 1, hence the +1.
                If dtColumn.ColumnName.StartsWith(strColumnPrefix & "_") Then
                    If Not dctColumnChangeRange.ContainsKey(strColumnPrefix) Then
                        dctColumnChangeRange.Add(strColumnPrefix, New ColumnRange)
                    End If
                    dctColumnChangeRange(strColumnPrefix).AddColumnToRange( _
                        dtColumn.Ordinal + 1)
                    ' Matches both _OldInt and _NewInt, so the enum code columns are centred.
                    If dtColumn.ColumnName.EndsWith("Int") Then collCenterColumn.Add( _
                        dtColumn.Ordinal + 1)
                End If
            Next dtColumn
        Next strColumnPrefix
        For Each intColumn As Integer In collCenterColumn
            SwExcel.Range.CenterColumn(xlSheet, intColumn)
        Next intColumn

        SwProgressBar.Reset(pbStatus, dtPreview.Rows.Count)
        Dim dtmStart As Date = Now
        ' Change highlighting needs one range per changed group per row, so it is done only when
        ' there are 300 rows or fewer. Larger previews get only their error rows coloured.
        Dim boolUpdateStatusEveryRow As Boolean = (dtPreview.Rows.Count <= 300)
        For intDataTableRowIndex As Integer = 1 To dtPreview.Rows.Count
            Dim drPreview As DataRow = dtPreview.Rows(intDataTableRowIndex - 1)
            ' Sheet row 1 is the header, so table index 1 is sheet row 2.
            Dim intSheetRowNumber As Integer = intDataTableRowIndex + 1
            SwProgressBar.IncrementValue(pbStatus)
            If boolUpdateStatusEveryRow Then
                For Each strPropertyKey As String In previewParams.ImportColumnsList
                    If SwDataRow.GetBooleanValue(drPreview, strPropertyKey & "_Changed") Then
                        Dim cr As ColumnRange = dctColumnChangeRange(strPropertyKey)
                        Dim xlColorRange As Excel.Range = SwExcel.Range.GetRange( _
                            xlSheet, intSheetRowNumber, cr.ColumnMin, _
                            intSheetRowNumber, cr.ColumnMax)
                        ' In Excel's default palette, colour index 5 is blue and 3 is red, so
                        ' changes show in blue and error rows in red.
                        xlColorRange.Font.ColorIndex = 5
                        xlColorRange.Font.Bold = True
                    End If
                Next strPropertyKey
            End If
            If SwDataRow.GetBooleanValue(drPreview, "AnyErrors") Then
                Dim xlColorRange As Excel.Range = _
                    SwExcel.Range.GetRangeOfRows(xlSheet, intSheetRowNumber, _
                    intSheetRowNumber)
                xlColorRange.Font.ColorIndex = 3
                xlColorRange.Font.Bold = True
            End If
        Next intDataTableRowIndex
ExitProc:
        Return Result
    End Function

    Private Sub btnUpdateTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateTable.Click
        SwForm.HourglassOn(Me)
        Dim Result As String = UpdateDatabase()
        If Result <> String.Empty Then GoTo ExitProc

ExitProc:
        SwForm.HourglassOff(Me)
        SwMessageBox.ShowError(Result)
    End Sub

    ''' <summary>
    ''' The last preview that succeeded, which is what UpdateDatabase writes to the database.
    ''' </summary>
    Private Property Params() As GeneratePreviewParams
        Get
            Return mvarParams
        End Get
        Set(ByVal value As GeneratePreviewParams)
            mvarParams = value
        End Set
    End Property

    Private Property ImportedDataTable() As DataTable
        Get
            Return mvarImportedDataTable
        End Get
        Set(ByVal value As DataTable)
            mvarImportedDataTable = value
        End Set
    End Property

    ''' <summary>
    ''' Skips rows with errors and rows without changes. For each remaining row it builds an UPDATE
    ''' that sets only the changed columns and matches the key. With Only Show SQL checked, no
    ''' connection is opened and the statements go to txtOutput. Otherwise each statement runs in
    ''' turn, and the method stops at the first one that fails or affects other than exactly one
    ''' record.
    ''' </summary>
    Private Function UpdateDatabase() As String
        Dim Result As String = String.Empty
        Dim strSql As String = String.Empty
        Dim previewParams As GeneratePreviewParams = Me.Params
        Dim dtPreview As DataTable = previewParams.PreviewDataTable

        SwProgressBar.Reset(pbStatus, dtPreview.Rows.Count)

        Dim sb As New System.Text.StringBuilder
        txtOutput.Clear()
        Dim dbCmd As SwDbCommand = Nothing
        If Not chkOnlyShowSqlStatements.Checked Then
            dbCmd = VeltaLiaPzMgr.PzConnection.Open(Result)
            If dbCmd Is Nothing Then GoTo ExitProc
        End If
        Dim intCounter As Integer = 0
        For Each drPreview As DataRow In dtPreview.Rows
            SwProgressBar.IncrementValue(pbStatus)
            Dim boolAnyErrors As Boolean = _
                SwDataRow.GetBooleanValue(drPreview, "AnyErrors")
            Dim boolAnyChanges As Boolean = _
                SwDataRow.GetBooleanValue(drPreview, "AnyChanges")
            ' AnyChanges is set only together with some column's _Changed flag, so every row that
            ' gets past here has at least one column to SET.
            If boolAnyErrors OrElse Not boolAnyChanges Then Continue For

            strSql = "UPDATE " & cbxImportToTableName.SelectedItem.ToString & " SET "
            Dim boolAnyColumnsToUpdate As Boolean = False
            For Each strLookupColumnName As String In previewParams.ImportColumnsList
                If Not SwDataRow.GetBooleanValue(drPreview, strLookupColumnName & "_Changed") Then Continue For
                ' A comma goes before every column but the first. Example: Price and Desc changed
                ' gives "UPDATE T SET Price = ..., Desc = ... WHERE PartNo = ...".
                If boolAnyColumnsToUpdate Then
                    strSql += ", "
                Else
                    boolAnyColumnsToUpdate = True
                End If
                ' Enum columns write the mapped code from _NewInt, not the sheet text.
                If VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.PropertyIsIntegerEnum(strLookupColumnName) Then
                    strSql += strLookupColumnName & " = " & _
                        SwDataRow.GetIntegerValue( _
                        drPreview, strLookupColumnName & "_NewInt").ToString
                Else
                    Dim strScrColumnName As String = strLookupColumnName & "_New"
                    ' The _New column was created with the database column's type, so this type
                    ' decides how the value is formatted for SQL.
                    Dim objDataType As Type = dtPreview.Columns(strScrColumnName).DataType

                    strSql += strLookupColumnName & " = "
                    If objDataType Is GetType(String) Then
                        strSql += SwString.StrSqlParam( _
                            SwDataRow.GetStringValue(drPreview, strScrColumnName), True)
                    ElseIf objDataType Is GetType(Integer) Then
                        strSql += SwString.StrSqlParam( _
                            SwDataRow.GetIntegerValue(drPreview, strScrColumnName), True)
                    ElseIf objDataType Is GetType(Double) Then
                        strSql += SwString.StrSqlParam( _
                            SwDataRow.GetDoubleValue(drPreview, strScrColumnName), True)
                    ElseIf objDataType Is GetType(Date) Then
                        strSql += SwString.StrSqlParam( _
                            SwDataRow.GetDateValue(drPreview, strScrColumnName), True)
                    Else
                        strSql += SwString.StrSqlParam( _
                            drPreview.Item(strScrColumnName), True)
                    End If
                End If
            Next strLookupColumnName
            ' The key value is read from the preview row's own key column, in the form given by
            ' PrimaryKeyDataType.
            strSql += " WHERE " & previewParams.PrimaryKeyColumnName & " = "
            Select Case previewParams.PrimaryKeyDataType
                Case VeltaLiaPzMgr.PrimaryKeyDataType.Integer
                    strSql += SwString.StrSqlParam( _
                        SwDataRow.GetIntegerValue(drPreview, previewParams.PrimaryKeyColumnName), True)
                Case VeltaLiaPzMgr.PrimaryKeyDataType.String
                    strSql += SwString.StrSqlParam( _
                        SwDataRow.GetStringValue(drPreview, previewParams.PrimaryKeyColumnName), True)
            End Select
            If chkOnlyShowSqlStatements.Checked Then
                sb.AppendLine(strSql)
            Else
                Dim intRecordsAffected As Integer = dbCmd.ExecuteNonQuery(strSql, Result)
                If Result <> String.Empty Then
                    Result = SwString.StrSqlErrorMsg("Unable to UPDATE record", Result, strSql)
                    GoTo ExitProc
                ElseIf intRecordsAffected <> 1 Then
                    Result = _
                        SwString.StrSqlErrorMsg( _
                        "This UPDATE statement affected " & intRecordsAffected & _
                        " records (should be exactly 1)", Result, strSql)
                    GoTo ExitProc
                Else
                    intCounter += 1
                End If
            End If
        Next drPreview
        ' The count line is written only when statements were actually executed.
        If Not chkOnlyShowSqlStatements.Checked Then
            sb.AppendLine("Updated " & intCounter & " record(s)")
        End If
        txtOutput.Text = sb.ToString
ExitProc:
        ' Every path that opened a connection goes through ExitProc, so the connection is closed
        ' on success and on failure alike.
        If Not dbCmd Is Nothing Then
            dbCmd.CloseConnection()
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Saves the workbook path, the worksheet name and the table name to a .dbtask INI file under
    ''' the UpdateFromExcel section. Column selections are not saved. Cancelling the dialog returns
    ''' an empty path, and nothing is written.
    ''' </summary>
    Private Sub btnSaveSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strFileSpec As String = SwFile.GetFileSave(VeltaLiaPzMgr.SavedTasksFolder, _
                "Update from Excel Task.dbtask", _
                "Save Database Task As", "Database Tasks (*.dbtask)|*.dbtask", _
                ".dbtask")
        If strFileSpec = String.Empty Then Exit Sub

        Dim IniFile As New SwIniFile(strFileSpec)
        With Me
            IniFile.WriteEntry("UpdateFromExcel", "WorkbookFullPath", _
                fnbUpdateFromWorkbook.FileName)
            IniFile.WriteEntry("UpdateFromExcel", "WorksheetName", _
                cbxUpdateFromWorksheetName.Text)

            IniFile.WriteEntry("UpdateFromExcel", "TableName", _
                cbxImportToTableName.Text)
        End With
    End Sub

End Class
