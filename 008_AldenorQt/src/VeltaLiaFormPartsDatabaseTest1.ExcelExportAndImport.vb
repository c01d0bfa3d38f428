' Drives a parts-database form with a timed status log, an export tab and an import tab, all
' working through the one Pz connection. On load, the schema lookups are initialised, the export
' table and view lists are filled, the importable target tables are listed, and the file boxes get
' default paths. Export builds a SELECT that LEFT-joins the checked tables and views on PartUID,
' then runs it with TOP(0) to list the columns. It then runs the full query, swaps integer enum
' columns for display text, and opens the result in Excel as a temporary CSV. Import requires a
' workbook, then a worksheet, then a target table, in that order. Only then can the column list
' intersect the worksheet's columns with the target table's columns and enable the preview.
' SetStatusText keeps a timestamp between calls so that each open step line can be closed with its
' elapsed time.
#Region " Imports statements "

Option Strict On
Option Explicit On

Imports System.Text
Imports System.Windows.Forms
Imports System.ComponentModel

Imports Outlook = Microsoft.Office.Interop.Outlook

Imports Aldenor
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Pz
Imports Aldenor.Qt.UI.Application
#End Region

Partial Public Class VeltaLiaFormPartsDatabaseTest1
    Inherits System.Windows.Forms.Form

#Region " Private variables and properties "

#End Region

#Region " Form load "

    Private Sub VeltaLiaFormPartsDatabaseTest1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'This will initialize all classes, so Pz property values in logs will have display text
        VeltaLiaPzDataTable.PzInitializeAllDataTableClasses()

        ' The returned error text is dropped here; the export button calls Initialize again and
        ' stops if it reports an error.
        Aldenor.Qt.Pz.VeltaLiaPzDataTables.Initialize(Me.PzConnection, _
             Aldenor.Qt.Pz.VeltaLiaPzDataTables.InitializeFlags.Schema, False)

        InitializeExportToExcelTab()

        ImportFromExcel_InitializeTab()

        ' The database paths and the category labor codes path sit under the application folder,
        ' while the two TAC spreadsheet paths are fixed absolute paths.
        Me.fnbDsCacheTemplate.FileName = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\PzToDs Template.mdb"

        Me.fnbDsCache.FileName = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\PzToDs.mdb"
        Me.fnbDsPartsOriginal.FileName = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\Parts_Original.mdb"
        Me.fnbTacPricingToolXls.FileName = "C:\Aldenor\Source\Data\DesignerSuiteDbManager\TAC\IA Series Pricing Tool 2009 v2.0.xls"
        Me.fnbTacPartsEx.FileName = "C:\Aldenor\Source\Data\DesignerSuiteDbManager\TAC\Pz-TacAll-Parts.xls"
        Me.fnbCategoryLaborCodes.FileName = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\Category Labor Codes.xls"

    End Sub

#End Region

#Region " Private properties and methods: "

    ''' <summary>
    ''' Picks the source folder from whichever import option is checked; both paths end with a
    ''' backslash so a file name can be appended directly.
    ''' </summary>
    Private Function IxvotoXlsPath() As String
        If Me.optImportIxvoto.Checked Then
            Return "C:\Aldenor\Source\Data\DesignerSuiteDbManager\Ixvoto\"
        ElseIf Me.optImportTAC.Checked Then
            Return "C:\Aldenor\Source\Data\DesignerSuiteDbManager\TAC\"
        Else
            ' When neither option is checked, Stop acts as a breakpoint and the caller then
            ' receives an empty path.
            Stop
            Return String.Empty
        End If
    End Function

#End Region

#Region " Public properties and methods: "

    ''' <summary>
    ''' Every database call in this form goes through the connection supplied by VeltaLiaPzMgr.
    ''' </summary>
    Public Function PzConnection() As SwDbConnection
        Return VeltaLiaPzMgr.PzConnection()
    End Function

    ''' <summary>
    ''' Writes a timestamped line to txtOutput and copies the message to txtStatus. A call without
    ''' boolDone leaves its line open, and the next call closes it with the seconds spent. For
    ''' example, "Loading" at 10:00:00 followed by "Saving" at 10:00:03.5 turns the first line into
    ''' "...Loading (3.50 seconds)" before the "Saving" line starts. Headings and done messages end
    ''' their own line at once and clear the timer, so no duration is added to them later.
    ''' </summary>
    Public Sub SetStatusText( _
            ByVal strMessage As String, _
            Optional ByVal boolDone As Boolean = False, _
            Optional ByVal boolHeading As Boolean = False)
        ' A Static local keeps its value between calls on this form instance; the empty date means
        ' no step line is open.
        Static dtLastTime As Date = SwDate.EmptyDate()

        ' If a previous step is still open then output the time spent in it
        If SwDate.IsNotEmptyDate(dtLastTime) Then
            Dim dtSpan As TimeSpan = Microsoft.VisualBasic.Now.Subtract(dtLastTime)
            Dim dbSeconds As Double = dtSpan.TotalSeconds
            Me.txtOutput.AppendText(" (" & Format(dbSeconds, "N2") & " seconds)" & ControlChars.NewLine)
        End If

        ' If heading then insert a blank line before the timestamp
        dtLastTime = Now
        ' A heading gets a blank line before it and clears the timer, so the heading itself is
        ' never timed.
        If boolHeading Then
            Me.txtOutput.AppendText(ControlChars.NewLine)
            dtLastTime = SwDate.EmptyDate()
        End If

        ' Insert time stamp
        Me.txtOutput.AppendText(Now & ControlChars.Tab & strMessage)

        ' Save last message to status text box
        Me.txtStatus.Text = strMessage

        ' If done or heading then output line feed, otherwise not
        If boolDone OrElse boolHeading Then
            Me.txtOutput.AppendText(ControlChars.NewLine)
            ' Clearing the timer stops the next call from appending a duration to a line that has
            ' already ended.
            dtLastTime = SwDate.EmptyDate()
        End If

        ' Give time for screen to update
        Application.DoEvents()
    End Sub

#End Region

#Region " Export to Excel "

#Region " InitializeExportToExcelTab() "

    ''' <summary>
    ''' Fills the two export list boxes with the database's table names and view names. Any failed
    ''' step jumps to the label, so if the view query fails the table list stays filled and the view
    ''' list stays empty.
    ''' </summary>
    Private Sub InitializeExportToExcelTab()
        Dim dbcnPz As SwDbConnection = Me.PzConnection()
        Dim dtXls As DataTable
        Dim dtView As DataTable

        Dim strError As String = String.Empty
        Dim dbcmd As SwDbCommand = dbcnPz.Open(strError)
        ' Open returns Nothing on failure and puts the reason in strError.
        If dbcmd Is Nothing Then GoTo DoneWithError

        Dim strSql As String = Aldenor.Data.SwDataSql.SystemQueries.SqlQuery_GetTableList
        dtXls = dbcmd.ExecuteDataTable(strSql, "Tables", strError)
        If dtXls Is Nothing Then GoTo DoneWithError

        For Each drTable As DataRow In dtXls.Rows
            Me.lbxExportTables.Items.Add(SwDataRow.GetStringValue(drTable, "TableName", "", ""))
        Next

        strSql = Aldenor.Data.SwDataSql.SystemQueries.SqlQuery_GetViewList
        dtView = dbcmd.ExecuteDataTable(strSql, "Views", strError)
        If dtView Is Nothing Then GoTo DoneWithError

        For Each drView As DataRow In dtView.Rows
            Me.lbxExportViews.Items.Add(SwDataRow.GetStringValue(drView, "ViewName", "", ""))
        Next

' Normal completion also falls through to this label; strError is then empty, so no message box
' appears and only the connection is closed.
DoneWithError:
        dbcnPz.Close()
        If strError <> String.Empty Then MessageBox.Show(strError)
    End Sub

#End Region

#Region " GetExportQuery "

    ''' <summary>
    ''' Returns the export SQL, or an empty string with strError set. When listTables is Nothing, it
    ''' is filled ByRef with the checked tables followed by the checked views, so the caller gets
    ''' back the list actually used. Example: Parts and Prices checked, structure only, no column
    ''' list gives "SELECT TOP(0) *  FROM " followed by the LEFT join of both tables on PartUID.
    ''' </summary>
    Private Function GetExportQuery( _
            ByVal boolUseColumnList As Boolean, _
            ByVal boolStructureOnly As Boolean, _
            ByRef listTables As List(Of String), _
            ByRef strError As String) As String
        Dim sbSql As New StringBuilder()
        Dim strJoin As String
        Dim lstColumns As List(Of String)

        ' ** Default to the checked tables and views **
        If listTables Is Nothing Then
            listTables = New List(Of String)
            listTables.AddRange(SwCheckedListBox.GetCheckedItemsAsStringList(Me.lbxExportTables, Nothing))
            listTables.AddRange(SwCheckedListBox.GetCheckedItemsAsStringList(Me.lbxExportViews, Nothing))
        End If

        ' The Nothing test cannot succeed after the default fill; the count test catches a form
        ' with nothing checked.
        If listTables Is Nothing OrElse listTables.Count = 0 Then
            strError = "There are no tables or views selected."
            Return String.Empty
        End If

        ' Reverses the caller's list in place, so the table that comes first in the join and in
        ' listTables(0) also changes for the caller.
        If Me.chkExportReveseTableOrder.Checked Then listTables.Reverse()

        sbSql.Append("SELECT ")
        ' TOP(0) returns the result's columns with no rows, which is enough to read the column
        ' names.
        If boolStructureOnly Then sbSql.Append("TOP(0) ")

        If boolUseColumnList Then
            lstColumns = SwCheckedListBox.GetCheckedItemsAsStringList(Me.lbxExportColumns, Nothing)
            If lstColumns.Count = 0 Then
                strError = "There are no columns selected."
                Return String.Empty
            End If
            ' Checked column names are inserted verbatim, so a qualified entry such as
            ' "Parts.PartUID" from LoadExportColumnList is kept intact.
            sbSql.Append(SwList.Join(lstColumns, ", "))
        Else
            sbSql.Append("* ")
        End If

        sbSql.Append(" FROM ")

        ' ** Join all tables on PartUID **
        strJoin = SwDataSql.CreateJoinClause(listTables.ToArray(), SwList.Repeat("PartUID", listTables.Count).ToArray(), "LEFT")
        ' An empty join clause is the only failure signal from CreateJoinClause checked here.
        If strJoin = String.Empty Then
            strError = "Unable to create JOIN clause"
            Return String.Empty
        End If

        sbSql.Append(strJoin)
        Return sbSql.ToString()
    End Function

#End Region

#Region " LoadExportColumnList "

    ''' <summary>
    ''' Runs the structure-only query with all columns and lists each result column in
    ''' lbxExportColumns, returning error text or an empty string. The list is cleared only after
    ''' the query succeeds, so a failure keeps the previous entries. A successful reload drops every
    ''' existing check.
    ''' </summary>
    Private Function LoadExportColumnList() As String
        Dim dbcnPz As SwDbConnection
        Dim dt As DataTable
        Dim listTables As List(Of String)
        Dim strSql As String
        Dim strError As String = String.Empty

        listTables = Nothing
        strSql = GetExportQuery(False, True, listTables, strError)
        If strError <> String.Empty Then GoTo DoneWithError

        dbcnPz = Me.PzConnection()
        dt = dbcnPz.ExecuteDataTable(strSql, strError)
        If dt Is Nothing Then GoTo DoneWithError

        Me.lbxExportColumns.Items.Clear()
        For Each dc As DataColumn In dt.Columns
            If dc.ColumnName = "PartUID" Then
                ' A column named exactly PartUID is listed with the first table's name in front,
                ' so that it is qualified when it is later used in the column list.
                Me.lbxExportColumns.Items.Add(listTables(0) & ".PartUID")
            Else
                Me.lbxExportColumns.Items.Add(dc.ColumnName)
            End If
        Next

DoneWithError:
        Return strError
    End Function

#End Region

#Region " GetExportDataTable "

    ''' <summary>
    ''' Runs the export query with the checked columns and all rows, then replaces enum columns. The
    ''' table is returned even when the replacement step puts an error in strError.
    ''' </summary>
    Private Function GetExportDataTable(ByRef strError As String) As DataTable
        Dim dbcnPz As SwDbConnection
        Dim dt As DataTable
        Dim listTables As List(Of String) = Nothing
        Dim strSql As String = GetExportQuery(True, False, listTables, strError)
        If strError <> String.Empty Then Return Nothing

        ' Replaces the whole output log with the SQL being run, including any earlier
        ' SetStatusText lines.
        Me.txtOutput.Text = strSql

        dbcnPz = Me.PzConnection()
        dt = dbcnPz.ExecuteDataTable(strSql, strError)
        If dt Is Nothing Then Return Nothing

        strError = ReplaceEnumValueColumns(dt)

        Return dt
    End Function

#End Region

#Region " ReplaceEnumValueColumns "

    ''' <summary>
    ''' Replaces integer enum columns with their display text, stopping at the first error. Property
    ''' names are matched to column names by index; when none are given, each column's own name is
    ''' used. A column is changed only if its property is found, is an integer enum, and the column
    ''' type is exactly Integer. Example: columns {"A","B"} with property names {"X"} has the
    ''' shorter list discarded, so "A" and "B" are looked up by their own names.
    ''' </summary>
    Private Function ReplaceEnumValueColumns( _
            ByVal dt As DataTable, _
            Optional ByVal listColumnNames As List(Of String) = Nothing, _
            Optional ByVal listPropertyNames As List(Of String) = Nothing) As String
        Dim strError As String = String.Empty
        Dim dtStart As Date = Now
        Dim dc As DataColumn
        Dim intPropertyID As Integer
        Dim strColumnName As String
        Dim strPropertyName As String

        ' ** Default to all columns of the table **
        If listColumnNames Is Nothing Then
            listColumnNames = New List(Of String)
            ' When the columns default to the whole table, any supplied property names are
            ' dropped, because they cannot line up by index with the table's own column order.
            listPropertyNames = Nothing
            For Each dcColumn As DataColumn In dt.Columns
                listColumnNames.Add(dcColumn.ColumnName)
            Next
        End If

        If listPropertyNames IsNot Nothing AndAlso listPropertyNames.Count < listColumnNames.Count Then listPropertyNames = Nothing

        For intIndex As Integer = 0 To listColumnNames.Count - 1
            strColumnName = listColumnNames(intIndex)
            dc = dt.Columns(strColumnName)
            ' Names that are not in the table are skipped without an error.
            If dc Is Nothing Then Continue For

            strPropertyName = dc.ColumnName
            If listPropertyNames IsNot Nothing Then strPropertyName = listPropertyNames(intIndex)

            intPropertyID = VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.FindPropertyID(strPropertyName)
            ' A non-positive ID is treated as a property that was not found.
            If intPropertyID <= 0 Then Continue For
            If Not VeltaLiaPzDataTables.Pz_Schema_PropertyIndex.PropertyIsIntegerEnum(intPropertyID) Then Continue For
            ' The type check is exact, so Long, Short or String columns are left unchanged even
            ' for enum properties.
            If dc.DataType IsNot GetType(Integer) Then Continue For

            strError = ReplaceEnumValueColumn(dc, intPropertyID)
            If strError <> String.Empty Then GoTo DoneWithError
        Next

        ' The timing line is skipped when an error jumps straight to the label.
        Dim tsElapsed As TimeSpan = Now - dtStart
        Debug.WriteLine("ReplaceEnumValueColumns: " & tsElapsed.TotalSeconds.ToString() & " seconds")

DoneWithError:
        Return strError
    End Function

    ''' <summary>
    ''' Adds a string column named after the original plus "_DisplayText_", fills it, removes the
    ''' original, and gives the new column the original name and position. For example, "Status" at
    ''' ordinal 3 holding 2 ends as a string "Status" at ordinal 3 holding the display text found
    ''' for property and value 2, with "2" passed as the last lookup argument.
    ''' </summary>
    Private Function ReplaceEnumValueColumn(ByVal dc As DataColumn, ByVal intPropertyID As Integer) As String
        Dim strError As String = String.Empty
        Dim strNewColumnName As String = dc.ColumnName & "_DisplayText_"
        ' Adding throws if a column with the suffixed name already exists in the table.
        Dim dcNew As DataColumn = dc.Table.Columns.Add(strNewColumnName, GetType(String))
        Dim intOrdinal As Integer
        Dim strColumnName As String
        Dim intValue As Integer
        Dim strDisplayText As String

        ' ** Fill the new column with the display text of each value **
        For Each dr As DataRow In dc.Table.Rows
            ' Null values are read as -1, so null and negative values leave the new cell empty.
            intValue = SwInteger.IntNotNull(dr(dc.Ordinal), -1)
            If intValue >= 0 Then
                strDisplayText = VeltaLiaPzDataTables.Pz_Schema_PropertyValues.FindPropertyDisplayText(intPropertyID, intValue, intValue.ToString())
                dr(dcNew.Ordinal) = strDisplayText
            End If
        Next

        ' ** Replace the original column with the new one **
        intOrdinal = dc.Ordinal
        strColumnName = dc.ColumnName
        ' The ordinal is captured before Remove shifts later columns left. The new column is
        ' renamed only after the original is gone, because two columns cannot share a name.
        dc.Table.Columns.Remove(dc)
        dcNew.ColumnName = strColumnName
        dcNew.SetOrdinal(intOrdinal)

        Return strError
    End Function

#End Region

#Region " btnExportLoadColumnList_Click "

    Private Sub btnExportLoadColumnList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportLoadColumnList.Click
        Dim strError As String = String.Empty

        ' Reloading the list clears the column checks, so they have to be set again afterwards.
        strError = LoadExportColumnList()

        VeltaLiaMessageBox.ShowError(strError)
    End Sub

    Private Sub btnExportColumnsSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportColumnsSelectAll.Click
        SwCheckedListBox.SetAllCheckState(Me.lbxExportColumns, CheckState.Checked)
    End Sub

    Private Sub btnExportColumnsUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportColumnsUnselectAll.Click
        SwCheckedListBox.SetAllCheckState(Me.lbxExportColumns, CheckState.Unchecked)
    End Sub

    ''' <summary>
    ''' Reinitialises the schema, builds the export table, writes it to a temporary CSV under the
    ''' application's Temp folder, and opens that file as an Excel workbook. The workbook is left
    ''' open for the user, and the CSV is not removed here.
    ''' </summary>
    Private Sub btnExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportToExcel.Click
        Dim dtDataTable As DataTable
        Dim strError As String = String.Empty

        strError = Qt.Pz.VeltaLiaPzDataTables.Initialize(Me.PzConnection(), VeltaLiaPzDataTables.InitializeFlags.Schema, False)
        If strError <> String.Empty Then GoTo DoneWithError

        dtDataTable = Me.GetExportDataTable(strError)
        If dtDataTable Is Nothing Then GoTo DoneWithError

        ' The temp name uses the prefix PzExport, and ".csv" is appended so Excel opens the file
        ' as comma-separated text.
        Dim strFileSpec As String = SwFile.TempFileGetName(SwFile.ApplicationPathWithTrailingSlash() & "Temp", "PzExport") & ".csv"

        Dim wbCSV As Microsoft.Office.Interop.Excel.Workbook = Aldenor.Office.SwExcel.Application.OpenWorkbookFromDataTable(dtDataTable, strFileSpec, String.Empty, True, strError)
        If wbCSV Is Nothing Then GoTo DoneWithError

DoneWithError:
        VeltaLiaMessageBox.ShowError(strError)

    End Sub

#End Region

#End Region

#Region " Import from Excel "

#Region " Properties "

    ''' <summary>
    ''' Holds the worksheet rows loaded by ImportFromExcel_LoadImportDataTable and read by
    ''' ImportFromExcel_GetColumnList.
    ''' </summary>
    Private Property ImportFromExcel_ImportedDataTable() As DataTable
        Get
            Return mvarImportFromExcel_ImportedDataTable
        End Get
        Set(ByVal value As DataTable)
            mvarImportFromExcel_ImportedDataTable = value
        End Set
    End Property

    Private Property ImportFromExcel_PreviewDataTable() As DataTable
        Get
            Return mvarImportFromExcel_PreviewDataTable
        End Get
        Set(ByVal value As DataTable)
            mvarImportFromExcel_PreviewDataTable = value
        End Set
    End Property

    Private Property ImportFromExcel_ImportColumnList() As List(Of String)
        Get
            Return mvarImportFromExcel_ImportColumnList
        End Get
        Set(ByVal value As List(Of String))
            mvarImportFromExcel_ImportColumnList = value
        End Set
    End Property

#End Region

#Region " Private methods: "

    ''' <summary>
    ''' Restores the folder last saved by the file-change handler and fills the target combo with
    ''' the schema's importable tables.
    ''' </summary>
    Private Sub ImportFromExcel_InitializeTab()
        Dim iniFile As SwIniFile = VeltaLiaGlobals.Current.IniFile

        Dim strPath As String = iniFile.ReadEntry("Parts Database Manager", "ImportFromExcelFolderPath", "", False)
        If strPath <> String.Empty Then
            Me.fnbImportFromExcel.FolderName = strPath
        End If

        ' ** Table names **
        Me.cbxImportFromExcel_ToTableName.Items.AddRange(Aldenor.Qt.Pz.VeltaLiaPzDataTables.Pz_Schema_Tables.GetImportableTableList.ToArray())
    End Sub

    ''' <summary>
    ''' Index 0 of the worksheet combo is the blank placeholder, so a real worksheet and a target
    ''' table must both be chosen before the column list can be fetched.
    ''' </summary>
    Private Sub ImportFromExcel_EnableDisableControls()
        Me.btnImportFromExcel_GetColumnList.Enabled = (Me.cbxImportFromExcel_WorksheetName.SelectedIndex > 0 AndAlso Me.cbxImportFromExcel_ToTableName.SelectedIndex >= 0)
    End Sub

#End Region

    ''' <summary>
    ''' Refills the worksheet combo when the workbook changes; on failure the combo is emptied and
    ''' the button disabled. In either case, the file's parent folder is saved to the INI file for
    ''' the next session.
    ''' </summary>
    Private Sub fnbImportFromExcel_FileNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fnbImportFromExcel.FileNameChanged
        Dim strError As String = ImportFromExcel_PopulateWorksheetName()
        If strError <> String.Empty Then
            Me.cbxImportFromExcel_WorksheetName.Items.Clear()
            ImportFromExcel_EnableDisableControls()
            VeltaLiaMessageBox.ShowError(strError)
        End If

        Dim iniFile As SwIniFile = VeltaLiaGlobals.Current.IniFile

        iniFile.WriteEntry("Parts Database Manager", "ImportFromExcelFolderPath", SwFile.FileSpecGetParent(Me.fnbImportFromExcel.FileName, 1, False))
    End Sub

    Private Function ImportFromExcel_PopulateWorksheetName() As String
        Dim dt As DataTable
        Dim strError As String = String.Empty

        ' Returns Nothing on failure and puts the reason in strError.
        Dim lstWorksheet As List(Of String) = Aldenor.Office.SwExcel.Application.GetWorksheetList(Me.fnbImportFromExcel.FileName, strError)
        If lstWorksheet Is Nothing Then GoTo DoneWithError

        Me.cbxImportFromExcel_WorksheetName.Items.Clear()
        ' The blank first entry means no worksheet is selected at first; selecting index 0 raises
        ' SelectedIndexChanged, which keeps the column-list button disabled.
        Me.cbxImportFromExcel_WorksheetName.Items.Add(String.Empty)

        For Each strWorksheet As String In lstWorksheet
            Me.cbxImportFromExcel_WorksheetName.Items.Add(strWorksheet)
        Next

        Me.cbxImportFromExcel_WorksheetName.SelectedIndex = 0

DoneWithError:
        Return strError
    End Function

    Private Sub cbxImportFromExcel_ToTableName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxImportFromExcel_ToTableName.SelectedIndexChanged
        ' Shows the target table's primary key; ImportFromExcel_GetColumnList later reads this
        ' text box as the key the worksheet must contain.
        Me.txtImportFromExcel_PrimaryKey.Text = Aldenor.Qt.Pz.VeltaLiaPzDataTables.Pz_Schema_Tables.GetPrimaryKey(Me.cbxImportFromExcel_ToTableName.SelectedItem.ToString())

        ImportFromExcel_EnableDisableControls()
    End Sub

    Private Sub cbxImportFromExcel_WorksheetName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxImportFromExcel_WorksheetName.SelectedIndexChanged
        ImportFromExcel_EnableDisableControls()
    End Sub

    Private Sub btnImportFromExcel_GetColumnList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportFromExcel_GetColumnList.Click
        ' The hourglass is turned off before the message box, so the cursor is back to normal
        ' while the error is shown.
        SwForm.HourglassOn(Me)
        Dim strError As String = ImportFromExcel_GetColumnList()

        SwForm.HourglassOff(Me)
        VeltaLiaMessageBox.ShowError(strError)
    End Sub

    ''' <summary>
    ''' Reads the chosen worksheet by opening the workbook file as a connection; the [Name$] form
    ''' addresses a whole sheet, so sheet "Parts" becomes SELECT * FROM [Parts$]. The property is
    ''' set even when the read fails.
    ''' </summary>
    Private Function ImportFromExcel_LoadImportDataTable() As String
        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty
        Dim dbcnImport As SwDbConnection

        dbcnImport = New SwDbConnection(Me.fnbImportFromExcel.FileName)
        strSql = "SELECT * FROM [" & Me.cbxImportFromExcel_WorksheetName.SelectedItem.ToString & "$]"

        Me.ImportFromExcel_ImportedDataTable = dbcnImport.ExecuteDataTable(strSql, strError)
        If Me.ImportFromExcel_ImportedDataTable Is Nothing Then
            GoTo DoneWithError
        End If

DoneWithError:
        Return strError
    End Function

    ''' <summary>
    ''' Reads the target table's columns with TOP(0), loads the worksheet, and lists the column
    ''' names the two share in both checked list boxes. Preview is enabled only when the primary key
    ''' is among the worksheet's columns; Update is only ever disabled here. A missing key shows a
    ''' message but still fills the lists and returns an empty error.
    ''' </summary>
    Private Function ImportFromExcel_GetColumnList() As String
        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty
        Dim dtToTable As DataTable
        Dim dtExcel As DataTable
        Dim lstIntersection As List(Of String)
        Dim strPrimaryKey As String

        Dim strToTableName As String = Me.cbxImportFromExcel_ToTableName.SelectedItem.ToString

        strSql = "SELECT TOP(0) * FROM [" & strToTableName & "]"
        dtToTable = Me.PzConnection.ExecuteDataTable(strSql, strError)
        If dtToTable Is Nothing Then
            GoTo DoneWithError
        End If

        strError = Me.ImportFromExcel_LoadImportDataTable
        If strError <> String.Empty Then GoTo DoneWithError

        dtExcel = ImportFromExcel_ImportedDataTable

        lstIntersection = SwDataTable.GetIntersectingColumnList(dtToTable, dtExcel)

        ' ** Get primary key **
        strPrimaryKey = Me.txtImportFromExcel_PrimaryKey.Text
        ' The key is checked against the worksheet's columns, not the target table's columns.
        If Not dtExcel.Columns.Contains(strPrimaryKey) Then
            VeltaLiaMessageBox.ShowError("The desintation table does not include the Primary Key")

            ' Disable the other buttons
            Me.btnImportFromExcel_Preview.Enabled = False
            Me.btnImportFromExcel_Update.Enabled = False

        Else
            Me.btnImportFromExcel_Preview.Enabled = True

        End If

        ' ** Bind the columns to the checked list boxes **
        Me.lbxImportFromExcel_ColumnsToPreview.Items.Clear()
        Me.lbxImportFromExcel_ColumnsToPreview.Items.AddRange(lstIntersection.ToArray())

        Me.lbxImportFromExcel_ColumnsToImport.Items.Clear()
        Me.lbxImportFromExcel_ColumnsToImport.Items.AddRange(lstIntersection.ToArray())

DoneWithError:
        Return strError
    End Function

    Private Sub btnImportFromExcel_Preview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportFromExcel_Preview.Click
        SwForm.HourglassOn(Me)

        ' Preview generation runs under the hourglass, and any returned error is shown afterwards.
        Dim strError As String = ImportFromExcel_GeneratePreview()

        SwForm.HourglassOff(Me)
        SwMessageBox.ShowError(strError)
    End Sub

    ''' <summary>
    ''' Marks a preview row as failed; the row's table must have AnyErrors and ErrorMessage columns,
    ''' and a later call on the same row replaces the earlier message.
    ''' </summary>
    Private Sub ImportFromExcel_GeneratePreview_SetError(ByVal drNew As DataRow, ByVal strErrorMessage As String)
        drNew("AnyErrors") = True
        drNew("ErrorMessage") = strErrorMessage
    End Sub

#End Region

End Class
