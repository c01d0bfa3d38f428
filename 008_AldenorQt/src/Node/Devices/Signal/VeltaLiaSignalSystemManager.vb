' Holds the folder paths, database connection and in-memory list of monitor screens for one signal
' system, and produces Excel reports from monitor block data. The constructor builds the project
' tree and monitor inf file, then upgrades the signal database schema step by step.
' BuildMonitorScreenList merges DSLIST rows with the *.SSF files found on disk, links each entry
' to a screen in the system's screen container and marks which ones get generated.
' LoadMonitorScreenImportSheetFields then adds per-screen settings from a workbook, so it needs
' that list to be built first. The PmGen methods write block report fields back to
' MonitorFileBlocks, and the two shared report functions turn a block DataTable into CSV, open it
' in Excel, format it and optionally save it.
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Screens

Namespace Node.Devices.Signal
''' <summary>
''' Manage one or more Signal Systems
''' </summary>
''' <remarks>
''' Currently, manage one
''' </remarks>
Public Class VeltaLiaSignalSystemManager
    Public SignalSystem As VeltaLiaSignalSystemNode
    Public SignalFolderFullPath As String = String.Empty
    Public SignalDatabaseFullPath As String = String.Empty
    Public ProjectTree As VeltaLiaSignalProjectTree
    Public MonitorInfFile As VeltaLiaSignalMonitorInfFile
    Public MonitorScreens As VeltaLiaSignalMonitorScreenList
    ''' <summary>
    ''' Starts as Nothing and is never assigned in this class.
    ''' </summary>
    Public PmGenMonitorPointsLookupTable As Data.SwLookupTable = Nothing
    Public SourceScreenWidth As Integer
    Public ReadOnly Property SourceScreenHeight() As Integer
        Get
            ' Height is always three quarters of the width, so 1024 gives 768 and 800 gives 600;
            ' CInt rounds the product, so 1001 gives 750.75, which becomes 751.
            Return CInt(SourceScreenWidth * 0.75)
        End Get
    End Property
    ''' <summary>
    ''' Each folder helper appends a fixed subfolder name to SignalFolderFullPath as normalized by
    ''' FileSpecWithTrailingSlash, and the result ends in a backslash, so a file name can be
    ''' appended directly.
    ''' </summary>
    Public Function BitmapsFolderWithTrailingSlash() As String
        Return IO.SwFile.FileSpecWithTrailingSlash(SignalFolderFullPath) & "BITMAPS\"
    End Function
    Public Function MonitorFolderWithTrailingSlash() As String
        Return IO.SwFile.FileSpecWithTrailingSlash(SignalFolderFullPath) & "MONITOR\"
    End Function
    Public Function DigiBmpFolderWithTrailingSlash() As String
        Return IO.SwFile.FileSpecWithTrailingSlash(SignalFolderFullPath) & "DIGIBMP\"
    End Function
    Public Function LinkBmpFolderWithTrailingSlash() As String
        Return IO.SwFile.FileSpecWithTrailingSlash(SignalFolderFullPath) & "LINKBMP\"
    End Function
    Public Function ProjectFolderWithTrailingSlash() As String
        Return IO.SwFile.FileSpecWithTrailingSlash(SignalFolderFullPath) & "PROJECT\"
    End Function
    ''' <summary>
    ''' Fields are assigned before ProjectTree is created because the tree receives Me.
    ''' ValidateDatabaseVersion runs last, after the paths are set, because it connects through
    ''' SignalDatabaseFullPath. Its returned error string is not checked, so construction completes
    ''' even when the upgrade fails.
    ''' </summary>
    Public Sub New(ByVal qtSignal As VeltaLiaSignalSystemNode, ByVal strSignalFolderFullPath As String, ByVal strSignalDatabaseFullPath As String, ByVal intSourceScreenWidth As Integer)
        SignalFolderFullPath = strSignalFolderFullPath
        SignalDatabaseFullPath = strSignalDatabaseFullPath
        SignalSystem = qtSignal
        SourceScreenWidth = intSourceScreenWidth
        ProjectTree = New VeltaLiaSignalProjectTree(Me, strSignalDatabaseFullPath)
        MonitorInfFile = New VeltaLiaSignalMonitorInfFile(strSignalFolderFullPath)
        MonitorScreens = New VeltaLiaSignalMonitorScreenList
        ValidateDatabaseVersion() ' Migrate older database to latest version
    End Sub
    ''' <summary>
    ''' Replaces the monitor screen list with a new empty one; LoadForCompiler does not depend on
    ''' this, because it forces a rebuild anyway.
    ''' </summary>
    Public Sub ResetForCompiler()
        MonitorScreens = New VeltaLiaSignalMonitorScreenList
    End Sub
    ''' <summary>
    ''' Forces a fresh monitor screen list, then loads the project tree. The result is the tree's
    ''' error text, or an empty string on success.
    ''' </summary>
    Public Function LoadForCompiler() As String
        Dim strError As String = String.Empty
        BuildMonitorScreenList(True)
        strError = ProjectTree.EnsureLoadedForCompiler
        If strError <> String.Empty Then
            Return strError
        End If
        Return strError
    End Function
    ''' <summary>
    ''' The new list is built in a local variable and only replaces MonitorScreens at the end, so
    ''' callers keep the previous list until the build finishes. Passing False skips all work once
    ''' the list has been loaded.
    ''' </summary>
    Public Sub BuildMonitorScreenList(ByVal boolForceReload As Boolean)
        Dim dtSignalListFiltered As DataTable
        Dim myMonitorScreenList As VeltaLiaSignalMonitorScreenList
        Dim myQtScreenContainer As Containers.VeltaLiaScreenContainerNode
        Dim strSql As String
        Dim strError As String = String.Empty
        ' Reload if not loaded yet
        If MonitorScreens.IsLoaded = False OrElse boolForceReload Then
            myMonitorScreenList = New VeltaLiaSignalMonitorScreenList
            ' Load list of Monitor Screens from DSLIST table
            strSql = "SELECT * FROM DSLIST ORDER BY FileName"
            ' DatabaseConnection creates a new connection object on each call. If the query fails,
            ' the table is Nothing and the error text is not reported, so only screens found on
            ' disk end up in the list.
            dtSignalListFiltered = DatabaseConnection.ExecuteDataTable(strSql, "DSLIST", strError)

            Dim strSignalFilesSourceFolder As String
            Dim strSignalFiles() As String
            Dim intFileIsCUT As Integer
            Dim boolSignalMonitorFound As Boolean
            Dim oDataRow As DataRow
            Dim oMonitorScreen As VeltaLiaSignalMonitorScreen

            strSignalFilesSourceFolder = SignalSystem.SignalFolderFullPath & "\MONITOR"
            ' The file lookup uses SignalSystem's folder path, not this manager's
            ' SignalFolderFullPath field; a Nothing result is handled by the checks below.
            strSignalFiles = Aldenor.IO.SwDirectory.DirectoryGetFiles(strSignalFilesSourceFolder, "*.SSF")

            If strSignalFiles IsNot Nothing Then
                ' Set the filenames to just the filename (strip the folder from the file spec)
                For intFileIsCUT = 0 To strSignalFiles.Length - 1
                    ' The names are reduced so that they can be compared with the DSLIST FileName
                    ' values further down.
                    strSignalFiles(intFileIsCUT) = Aldenor.IO.SwFile.FileSpecFileName(strSignalFiles(intFileIsCUT))
                Next
            End If

            If Not dtSignalListFiltered Is Nothing Then
                ' Turn each entry into a Monitor Screen
                For Each oDataRow In dtSignalListFiltered.Rows
                    ' Get primary properties from DSLIST table
                    Dim strSignalFileFound As String = Data.SwDataRow.GetStringValue(oDataRow, "FileName", "")
                    Dim strDescription As String = Data.SwDataRow.GetStringValue(oDataRow, "Description", "")

                    ' Find whether SSF File is in list of files from the disk
                    boolSignalMonitorFound = (Not strSignalFiles Is Nothing AndAlso Array.IndexOf(strSignalFiles, strSignalFileFound) >= 0)

                    ' Every DSLIST row becomes an entry even when its SSF file is missing, in
                    ' which case SsfFileFound is False. Rows are added without a duplicate check.
                    ' Array.IndexOf uses ordinary string equality, so the match is exact and
                    ' case-sensitive.
                    oMonitorScreen = New VeltaLiaSignalMonitorScreen(Me, strSignalFileFound)
                    oMonitorScreen.FileManagerDescription = strDescription
                    oMonitorScreen.IsInFileManager = True
                    oMonitorScreen.SsfFileFound = boolSignalMonitorFound
                    myMonitorScreenList.Add(oMonitorScreen)
                Next
            End If

            ' Add any monitor screens that exist as actual files on the disk (for backward compatibility)
            If Not strSignalFiles Is Nothing Then
                ' Disk files that already matched a DSLIST row are skipped by FindByFileName, so
                ' each SSF file appears at most once. Files with no DSLIST row get an entry with
                ' no description and IsInFileManager left at its default.
                For Each strSignalFileFound As String In strSignalFiles
                    ' Get just the filename - don't want path and extension
                    strSignalFileFound = Aldenor.IO.SwFile.FileSpecFileName(strSignalFileFound)
                    If myMonitorScreenList.FindByFileName(strSignalFileFound) Is Nothing Then
                        ' Not found in list from DB, so add a minimal record to the MonitorScreens collection
                        oMonitorScreen = New VeltaLiaSignalMonitorScreen(Me, strSignalFileFound)
                        oMonitorScreen.SsfFileFound = True      ' We clearly found it, since we were just reviewing the disk
                        myMonitorScreenList.Add(oMonitorScreen)
                    End If
                Next
            End If

            ' Link Monitor Screens to the QtScreens
            myQtScreenContainer = SignalSystem.GetScreenContainerNode
            ' When the system has no screen container, no links are made here, and GenerateScreen
            ' then depends on whatever QtScreen the entry already holds.
            If myQtScreenContainer IsNot Nothing Then
                For Each oMonitorScreen In myMonitorScreenList
                    ' The link runs both ways, so a screen can reach its monitor screen and a
                    ' monitor screen can reach its screen.
                    oMonitorScreen.QtScreen = myQtScreenContainer.FindScreenBySignalSsfFileName(oMonitorScreen.SignalMonitorFileName)
                    ' Link the QtScreen back to its Monitor Screen
                    If Not oMonitorScreen.QtScreen Is Nothing Then
                        oMonitorScreen.QtScreen.SignalMonitorScreen = oMonitorScreen
                    End If
                Next
            End If

            ' Decide which Monitor Screens need to be Generated
            For Each oMonitorScreen In myMonitorScreenList
                ' A Monitor Screen is Generated if it has a QtScreen. Otherwise it is just passed through.
                oMonitorScreen.GenerateScreen = (Not oMonitorScreen.QtScreen Is Nothing AndAlso oMonitorScreen.SsfFileFound)
                ' Generation needs both a linked screen and the SSF file on disk. A DSLIST row
                ' whose file is missing is never generated, even when it is linked.
                If oMonitorScreen.GenerateScreen Then
                    ' The generated name comes from the linked screen's name, cleaned by
                    ' CleanNodeName with "X_" as its second argument.
                    oMonitorScreen.GenerateScreenName = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(oMonitorScreen.QtScreen.ScreenName, "X_")
                End If
            Next

            ' The list is sorted before it is published, and it is flagged as loaded so that later
            ' non-forced calls return at once.
            myMonitorScreenList.SortBySignalMonitorFileName()
            MonitorScreens = myMonitorScreenList
            MonitorScreens.IsLoaded = True
        End If
    End Sub
    ''' <summary>
    ''' Looks up the workbook through the system's file manager, queries the named worksheet as a
    ''' table and copies GenerateToUncName and GxTextFontSize onto matching monitor screens. It
    ''' returns an error text if the file or the sheet cannot be read, and an empty string
    ''' otherwise.
    ''' </summary>
    Public Function LoadMonitorScreenImportSheetFields(ByVal strWorkbookFileName As String, Optional ByVal strWorksheetName As String = "Monitor Screens") As String
        Dim strError As String = String.Empty
        Dim oQtFile As Files.VeltaLiaFileNode
        oQtFile = SignalSystem.FileManager.FindFileByNameAndEnsureLatestVersion(strWorkbookFileName, strError)
        If oQtFile Is Nothing Then
            Return strError
        End If
        ' The "$" suffix inside brackets is how Excel data providers address a worksheet as a
        ' table; any "]" is removed so the name cannot end the bracket early. For the default
        ' name, the query reads "SELECT * FROM [Monitor Screens$] ORDER BY SignalMonitorFileName".
        Dim strSql As String = "SELECT * FROM [" & Replace(strWorksheetName, "]", "") & "$] ORDER BY SignalMonitorFileName"
        Dim dbcon As New Data.SwDbConnection(oQtFile.FileFullPath)
        Dim dtScreens As DataTable
        dtScreens = dbcon.ExecuteDataTable(strSql, "Screens", strError)
        If dtScreens Is Nothing Then
            strError = "Unable to load Monitor Screen information from '" & strWorkbookFileName & "'[" & strWorksheetName & "] : " & strError
        Else
            Dim drRecord As DataRow
            Dim strScreenFileName As String
            Dim oScreen As VeltaLiaSignalMonitorScreen
            For Each drRecord In dtScreens.Rows
                strScreenFileName = Data.SwDataRow.GetStringValue(drRecord, "SignalMonitorFileName", "")
                ' Matching is against the current MonitorScreens list, so the list must be built
                ' first. Sheet rows with no matching screen are ignored, and no error is recorded
                ' for them.
                oScreen = MonitorScreens.FindByFileName(strScreenFileName)
                If oScreen Is Nothing Then
                    ' Oops, Screen record not found
                Else
                    ' Found Monitor Screen record, merge with additional info from the Monitor Screens sheet
                    oScreen.GenerateToUncName = Data.SwDataRow.GetStringValue(drRecord, "GenerateToUncName", "")
                    ' A blank or missing font size gives 0 through the default argument.
                    oScreen.GxTextFontSize = Data.SwDataRow.GetIntegerValue(drRecord, "GxTextFontSize", 0)
                End If
            Next
        End If
        Return strError
    End Function
    ''' <summary>
    ''' Returns a new connection object on every call; none of the callers in this class keep it.
    ''' </summary>
    Public Function DatabaseConnection() As Data.SwDbConnection
        Return New Data.SwDbConnection(SignalDatabaseFullPath)
    End Function
    ''' <summary>
    ''' Reads the stored schema version from Constants and runs each upgrade step whose threshold
    ''' the version is below. Version 1101 runs both steps, 1200 runs only the 1300 step, and 1300
    ''' or higher runs nothing. The first failing step stops the chain, so later steps never run
    ''' against a half-upgraded schema. It returns an empty string on success.
    ''' </summary>
    Public Function ValidateDatabaseVersion() As String
        ' Upgrades the DB file specified to the current QtSignal version
        Dim intQtDbVersionNumberCurrent As Integer
        Dim strSql As String
        Dim strError As String = String.Empty

        strSql = "SELECT QtDbVersionNumber FROM Constants"
        intQtDbVersionNumberCurrent = Me.DatabaseConnection.ExecuteScalarInteger(strSql, strError)
        If strError <> String.Empty Then
            Return strError
        End If

        ' Incrementally migrate from Nth version to current version by calling
        ' Function UpgradeFromVersionNNNNToMMMM for each consecutive set of versions
        ' NOTE : Upgrade functions should exit function prematurely if an error occurs
        strError = String.Empty
        If intQtDbVersionNumberCurrent < 1102 Then
            strError = UpgradeFromVersion1101To1200()
            If strError <> String.Empty Then
                Return strError
            End If
        End If
        If intQtDbVersionNumberCurrent < 1300 Then
            strError = UpgradeFromVersion1200To1300()
            If strError <> String.Empty Then
                Return strError
            End If
        End If

        Return strError
    End Function
    ''' <summary>
    ''' The version stamp is written only after both schema changes succeed. If a step fails first,
    ''' Constants keeps the old number.
    ''' </summary>
    Private Function UpgradeFromVersion1101To1200() As String
        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty

        strSql = "ALTER TABLE MonitorFileBlocks ADD IsPoint BIT, PanelAddress VARCHAR(50), PointPhysicalFullName VARCHAR(50), PmGenReportGxNote VARCHAR(255), PmGenReportPointNote VARCHAR(255)"
        DatabaseConnection.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            Return strError
        End If

        strSql = "DROP TABLE MonitorFilePoints"
        DatabaseConnection.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            Return strError
        End If

        strSql = "UPDATE Constants SET QtDbVersionNumber = 1200"
        DatabaseConnection.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            Return strError
        End If

        Return strError
    End Function
    ''' <summary>
    ''' The DSLIST columns created here are FileName and Description, which are the two fields
    ''' BuildMonitorScreenList reads.
    ''' </summary>
    Private Function UpgradeFromVersion1200To1300() As String
        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty


        ' Add DSLIST Table
        strSql = "CREATE TABLE DSLIST (FileName VARCHAR(13), Description VARCHAR(243))"
        DatabaseConnection.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            Return strError
        End If

        strSql = "UPDATE Constants SET QtDbVersionNumber = 1300"
        DatabaseConnection.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            Return strError
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Resets the PmGen report columns on every row of MonitorFileBlocks in one statement. The
    ''' connection is closed whether or not the update succeeded, and any error text is returned.
    ''' </summary>
    Public Function ClearMonitorFileBlockDatabasePmGenFields() As String
        Dim dbcon As Data.SwDbConnection
        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty

        strSql = String.Empty
        dbcon = New Data.SwDbConnection(SignalDatabaseFullPath)
        strSql = "UPDATE MonitorFileBlocks SET PmGenReportCode = 0, PmGenReportNote = '', PmGenReportGxNote = '', PmGenReportPointNote = ''"
        dbcon.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
        Else
            ' Success
        End If
        If Not dbcon Is Nothing Then
            dbcon.Close()
        End If
        Return strError
    End Function
    ''' <summary>
    ''' Writes the report fields of each signal block on the given screens back to MonitorFileBlocks
    ''' over a single opened command. pbStatus is used directly, so it must not be Nothing. Only
    ''' blocks with a report code above zero are written. The first failed update ends both loops
    ''' and returns a message that includes the SQL.
    ''' </summary>
    Public Function UpdateMonitorFileBlockDatabasePmGenFields(ByVal listScreens As VeltaLiaScreenList, ByVal pbStatus As ProgressBar) As String
        Dim dbcon As Data.SwDbConnection
        Dim dbcmd As Data.SwDbCommand
        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty
        Dim oQtScreen As VeltaLiaScreenNode
        Dim oQtBlock As Elements.VeltaLiaScreenElementNode
        Dim oQtSsfBlock As Elements.VeltaLiaScreenElementSsfBlock

        strSql = String.Empty
        pbStatus.Value = 0
        pbStatus.Maximum = listScreens.Count
        dbcon = New Data.SwDbConnection(SignalDatabaseFullPath)
        dbcmd = dbcon.Open(strError)
        ' If Open fails, no blocks are written and its error text is returned after the connection
        ' is closed.
        If dbcmd Is Nothing Then
        Else
            For Each oQtScreen In listScreens
                Windows.Forms.SwProgressBar.IncrementValue(pbStatus)
                For Each oQtBlock In oQtScreen.ChildElements
                    If oQtBlock.IsSignalBlock Then
                        oQtSsfBlock = CType(oQtBlock, Elements.VeltaLiaScreenElementSsfBlock)
                        If oQtSsfBlock.PmGenReportCode.Value > 0 Then
                            ' The block builds its own UPDATE statement, and an empty result skips
                            ' that block. An error left in strError with empty SQL does not stop
                            ' the block loop, but the check after the inner loop then ends the
                            ' screen loop.
                            strSql = oQtSsfBlock.GetSqlUpdateCommand("MonitorFileBlocks", strError)
                            If strSql <> String.Empty Then
                                dbcmd.ExecuteNonQuery(strSql, strError)
                                If strError <> String.Empty Then
                                    strError = Global.Aldenor.Types.SwString.StrSqlErrorMsg("Unable to update MonitorFileBlock", strError, strSql)
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
                ' Exit For inside the block loop only leaves that loop, so this second check is
                ' what stops processing of the remaining screens.
                If strError <> String.Empty Then
                    Exit For
                End If
            Next
        End If
        If Not dbcon Is Nothing Then
            dbcon.Close()
        End If
        Return strError
    End Function
    ''' <summary>
    ''' Same write-back as the screen-list overload, but it walks monitor screens and uses each
    ''' one's linked QtScreen. QtScreen is used without a Nothing check, so every entry passed in
    ''' must already be linked to a screen.
    ''' </summary>
    Public Function UpdateMonitorFileBlockDatabasePmGenFields(ByVal listMonitorScreens As VeltaLiaSignalMonitorScreenList, ByVal pbStatus As ProgressBar) As String
        Dim dbcon As Data.SwDbConnection
        Dim dbcmd As Data.SwDbCommand
        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty
        Dim oMonitorScreen As VeltaLiaSignalMonitorScreen
        Dim oQtScreen As VeltaLiaScreenNode
        Dim oQtBlock As Elements.VeltaLiaScreenElementNode
        Dim oQtSsfBlock As Elements.VeltaLiaScreenElementSsfBlock

        strSql = String.Empty
        pbStatus.Value = 0
        ' The progress bar is sized to the number of monitor screens and advanced once per screen.
        Windows.Forms.SwProgressBar.Reset(pbStatus, listMonitorScreens.Count)
        dbcon = New Data.SwDbConnection(SignalDatabaseFullPath)
        dbcmd = dbcon.Open(strError)
        If dbcmd Is Nothing Then
        Else
            For Each oMonitorScreen In listMonitorScreens
                Windows.Forms.SwProgressBar.IncrementValue(pbStatus)

                oQtScreen = oMonitorScreen.QtScreen
                For Each oQtBlock In oQtScreen.ChildElements
                    If oQtBlock.IsSignalBlock Then
                        oQtSsfBlock = CType(oQtBlock, Elements.VeltaLiaScreenElementSsfBlock)
                        If oQtSsfBlock.PmGenReportCode.Value > 0 Then
                            strSql = oQtSsfBlock.GetSqlUpdateCommand("MonitorFileBlocks", strError)
                            If strSql <> String.Empty Then
                                dbcmd.ExecuteNonQuery(strSql, strError)
                                If strError <> String.Empty Then
                                    strError = Global.Aldenor.Types.SwString.StrSqlErrorMsg("Unable to update MonitorFileBlock", strError, strSql)
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
                If strError <> String.Empty Then
                    Exit For
                End If
            Next
        End If
        If Not dbcon Is Nothing Then
            dbcon.Close()
        End If
        Return strError
    End Function
    ''' <summary>
    ''' Builds a CSV with one line per block row that passes the filters, opens it in Excel, applies
    ''' formatting and optionally saves it. The point and panel columns are added only in points
    ''' mode, and the note columns change with that mode as well. It returns the error from opening
    ''' or saving Excel, or an empty string.
    ''' </summary>
    Public Shared Function GenerateMonitorBlockReport( _
            ByVal dtSignalMonitorBlocks As DataTable, _
            ByVal boolMakeVisible As Boolean, _
            ByVal strSaveAsExcelFileName As String, _
            ByVal intMinimumAttributeReportCode As Integer, _
            ByVal boolOnlyShowExceptions As Boolean, _
            ByVal boolOnlyShowPoints As Boolean, _
            ByVal pbStatus As ProgressBar) As String
        Dim strError As String = String.Empty

        Dim intReportCode As Integer
        Dim boolIsException As Boolean
        Dim oColumnDefinitions As Office.SwExcel.ManualReports.ColumnDefinitionList
        Dim sbCsv As Text.StringBuilder
        Dim lineValues() As String
        Dim myExcel As Microsoft.Office.Interop.Excel.Workbook
        Dim mySheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim boolShowAsterisk As Boolean

        If Not pbStatus Is Nothing Then
            pbStatus.Value = 0
            pbStatus.Maximum = dtSignalMonitorBlocks.Rows.Count
        End If

        oColumnDefinitions = New Office.SwExcel.ManualReports.ColumnDefinitionList
        ' The first column holds the "***" marker, which is written into lineValues(1) after the
        ' row values are filled.
        oColumnDefinitions.AddColumn("", "C", -1)
        oColumnDefinitions.AddStringDataColumn("Signal File Name", "SsfFileName")
        oColumnDefinitions.AddIntegerDataColumn("Block #", "SsfBlockNumber")
        oColumnDefinitions.AddStringDataColumn("Block Type", "SsfBlockType")
        oColumnDefinitions.AddStringDataColumn("Point Descriptor", "PointDescriptor")
        If boolOnlyShowPoints Then
            oColumnDefinitions.AddStringDataColumn("Panel Address", "PanelAddress")
            oColumnDefinitions.AddStringDataColumn("Physical Point Name", "PointPhysicalFullName")
        End If
        oColumnDefinitions.AddIntegerDataColumn("Report Code", "PmGenReportCode")
        If boolOnlyShowPoints Then
            oColumnDefinitions.AddStringDataColumn("Report Point Note", "PmGenReportNote")
            oColumnDefinitions.AddStringDataColumn("Report Gx Note", "PmGenReportGxNote")
            oColumnDefinitions.AddStringDataColumn("Report Format Note", "PmGenFormatMessage")
        Else
            oColumnDefinitions.AddStringDataColumn("Report Note", "PmGenReportNote")
        End If
        oColumnDefinitions.AddStringDataColumn("Block Param Text", "BlockParamText")
        oColumnDefinitions.AddStringDataColumn("Block Param File Name", "BlockParamFileName")
        oColumnDefinitions.AddIntegerDataColumn("X", "")
        oColumnDefinitions.AddIntegerDataColumn("Y", "")
        oColumnDefinitions.AddIntegerDataColumn("Width", "")
        oColumnDefinitions.AddIntegerDataColumn("Height", "")
        oColumnDefinitions.AddIntegerDataColumn("XScaled", "")
        oColumnDefinitions.AddIntegerDataColumn("YScaled", "")
        oColumnDefinitions.AddIntegerDataColumn("Width Scaled", "WidthScaled")
        oColumnDefinitions.AddIntegerDataColumn("Height Scaled", "HeightScaled")
        ' Columns are numbered from 1, matching the index used below for the marker column.
        oColumnDefinitions.SetColumnNumbers(1)

        ' Build CSV file for these entries
        sbCsv = New Text.StringBuilder
        ' ReDim with Count as the upper bound gives Count + 1 slots for the values of each row.
        ReDim lineValues(oColumnDefinitions.Count)

        ' Move header to CSV
        Office.SwExcel.ManualReports.CsvEmitHeadings(sbCsv, oColumnDefinitions)

        Dim iSimpleRowIndex As Integer = 1
        For Each drData As DataRow In dtSignalMonitorBlocks.Rows
            Windows.Forms.SwProgressBar.IncrementValue(pbStatus)
            ' In points mode, rows whose IsPoint is not true are skipped before any other test.
            If (Not boolOnlyShowPoints OrElse Data.SwDataRow.GetBooleanValue(drData, "IsPoint")) Then
                intReportCode = Data.SwDataRow.GetIntegerValue(drData, "PmGenReportCode", 0)
                ' With a minimum of 1000, a row with code 500 is dropped, while a row with code
                ' 8011 is kept.
                If intReportCode < intMinimumAttributeReportCode Then
                    Continue For
                End If
                If boolOnlyShowExceptions Then
                    ' An exception here is a code below 1000 or of 8000 and above: 8011 and 500
                    ' pass, while 1500 is dropped.
                    boolIsException = (intReportCode < 1000 OrElse intReportCode >= 8000)
                    If Not boolIsException Then
                        Continue For
                    End If
                End If
                iSimpleRowIndex += 1
                lineValues.Initialize()
                Office.SwExcel.ManualReports.CsvSetValues(lineValues, oColumnDefinitions, drData)

                Dim strFormatMessage As String
                strFormatMessage = Data.SwDataRow.GetStringValue(drData, "PmGenFormatMessage", "")
                ' The marker rule also counts a non-empty format message. For example, code 2000
                ' with a format message gets "***" when all rows are shown, but it is dropped by
                ' the exceptions-only filter.
                boolShowAsterisk = (intReportCode >= 8000 OrElse intReportCode < 1000 OrElse strFormatMessage <> String.Empty)
                lineValues(1) = Global.Aldenor.Types.SwString.IIf(boolShowAsterisk, "***", "")
                Office.SwExcel.ManualReports.CsvEmitRow(sbCsv, oColumnDefinitions, lineValues)
            End If
        Next

        ' The CSV is written under the application's Temp folder and opened as a workbook; a
        ' failure leaves its text in strError.
        myExcel = Office.SwExcel.Application.OpenCsvFromString(sbCsv.ToString, IO.SwFile.ApplicationPathWithTrailingSlash & "Temp\Signal Block Report.csv", strError)
        mySheet = Office.SwExcel.Workbook.GetActiveWorksheet(myExcel)
        ' With no worksheet, no formatting or saving happens, and the open error is returned.
        If mySheet Is Nothing Then
            ' No Worksheet - Error already logged
            ' Leave excel open
        Else
            Office.SwExcel.Worksheet.GroupSummaryAbove(mySheet)
            Office.SwExcel.ManualReports.CsvBoldHeadingRow(mySheet)
            Office.SwExcel.ManualReports.SetColumnFormats(mySheet, oColumnDefinitions)
            Office.SwExcel.ManualReports.SetPageSetup(mySheet, Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape)

            If boolMakeVisible Then
                mySheet.Application.Visible = True
            End If

            ' Excel is closed and shut down only after a successful save of a report that is not
            ' shown. In every other case the workbook stays open.
            If strSaveAsExcelFileName <> String.Empty Then
                strError = Office.SwExcel.Workbook.SaveAs(myExcel, strSaveAsExcelFileName)
                If strError <> String.Empty Then
                    ' Leave excel open
                Else
                    If Not boolMakeVisible Then
                        ' Close and shutdown excel
                        ' Last resort: kill the process that was opened by this process
                        myExcel.Application.DisplayAlerts = False
                        Dim myApplication As Microsoft.Office.Interop.Excel.Application = myExcel.Application
                        myExcel.Close()
                        Office.SwExcel.Application.ShutdownApplication(myApplication) ' Shutdown Application and Kill Process created by startup
                    End If
                End If

            End If
        End If

        ' Runs on every path, including those that left Excel open.
        Office.SwExcel.Application.KillAllDeadInstances()
        Return strError
    End Function
    ''' <summary>
    ''' Writes one summary line per distinct SsfFileName, with point and exception counts, the panel
    ''' addresses used, and totals and percentages of codes 8020 and 8011.
    ''' </summary>
    Public Shared Function GeneratePointExceptionSummaryReport( _
            ByVal dtSignalMonitorBlocks As DataTable, _
            ByVal boolMakeVisible As Boolean, _
            ByVal strSaveAsExcelFileName As String, _
            ByVal pbStatus As ProgressBar) As String
        Dim strError As String = String.Empty

        Dim intReportCode As Integer
        Dim boolIsException As Boolean
        Dim oColumnDefinitions As Office.SwExcel.ManualReports.ColumnDefinitionList
        Dim sbCsv As Text.StringBuilder
        Dim myExcel As Microsoft.Office.Interop.Excel.Workbook
        Dim mySheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim strSsfFileNames As List(Of String)
        Dim iSimpleRowIndex As Integer
        Dim dvPoints As DataView
        Dim drPoint As DataRow
        Dim rvPoint As DataRowView
        Dim intTotalPoints As Integer
        Dim intTotalExceptions As Integer
        Dim intTotalGcmCodes As Integer
        Dim intTotalPointCodes As Integer
        Dim intTotalBsi As Integer
        Dim strPanelAddressFirst As String
        Dim strPanelAddresses As String
        Dim strPanelAddress As String
        Dim arrLongRow() As String
        Dim strPanelAddressList As List(Of String)

        oColumnDefinitions = New Office.SwExcel.ManualReports.ColumnDefinitionList
        oColumnDefinitions.AddStringDataColumn("Signal File Name", "")
        oColumnDefinitions.AddIntegerDataColumn("Points", "")
        oColumnDefinitions.AddStringDataColumn("Panel Address", "")
        oColumnDefinitions.AddIntegerDataColumn("Exceptions", "")
        oColumnDefinitions.AddIntegerDataColumn("Exception %", "")
        oColumnDefinitions.AddIntegerDataColumn("", "")
        oColumnDefinitions.AddIntegerDataColumn("GCM Not Found", "")
        oColumnDefinitions.AddIntegerDataColumn("Pt Descriptor Not Found", "")
        oColumnDefinitions.AddIntegerDataColumn("Total BSI", "")
        oColumnDefinitions.AddIntegerDataColumn("BSI %", "")
        oColumnDefinitions.SetColumnNumbers(1)

        ' Build CSV file for these entries
        sbCsv = New Text.StringBuilder
        ReDim arrLongRow(oColumnDefinitions.Count)

        ' Move header to CSV
        Office.SwExcel.ManualReports.CsvEmitHeadings(sbCsv, oColumnDefinitions)

        ' Loop through ssf block table rows
        dvPoints = New DataView(dtSignalMonitorBlocks)

        Dim strSsfFileName As String

        strSsfFileNames = Data.SwDataTable.GetStringColumn(dtSignalMonitorBlocks, "SsfFileName")
        ' The distinct names set both the row order and the progress bar maximum.
        strSsfFileNames = Global.Aldenor.Types.SwList.UniqueValues(strSsfFileNames)
        If Not pbStatus Is Nothing Then
            pbStatus.Value = 0
            pbStatus.Maximum = strSsfFileNames.Count
        End If
        iSimpleRowIndex = 1
        For Each strSsfFileName In strSsfFileNames
            Windows.Forms.SwProgressBar.IncrementValue(pbStatus)
            iSimpleRowIndex += 1
            arrLongRow.Initialize()

            ' Single quotes are doubled for the RowFilter expression, so O'NEIL becomes 'O''NEIL'.
            dvPoints.RowFilter = "SsfFileName = '" & Replace(strSsfFileName, "'", "''") & "'"

            ' Counts every block row of the file, because no IsPoint filter is applied in this
            ' report.
            intTotalPoints = dvPoints.Count
            intTotalExceptions = 0  ' Total
            intTotalGcmCodes = 0
            intTotalPointCodes = 0
            intTotalBsi = 0
            strPanelAddressFirst = String.Empty
            strPanelAddressList = New List(Of String)

            For Each rvPoint In dvPoints
                drPoint = rvPoint.Row
                intReportCode = Data.SwDataRow.GetIntegerValue(drPoint, "PmGenReportCode", 0)
                Dim strFormatMessage As String
                strFormatMessage = Data.SwDataRow.GetStringValue(drPoint, "PmGenFormatMessage", "")
                ' Uses the same exception rule as the marker in the block report: code below 1000,
                ' code of 8000 and above, or a non-empty format message.
                boolIsException = (intReportCode >= 8000 OrElse intReportCode < 1000 OrElse strFormatMessage <> String.Empty)
                intTotalExceptions += Global.Aldenor.Types.SwInteger.IIf(boolIsException, 1, 0)
                ' Code 8020 counts toward intTotalGcmCodes and 8011 toward intTotalPointCodes; the
                ' BSI total is their sum.
                intTotalGcmCodes += Global.Aldenor.Types.SwInteger.IIf(intReportCode = 8020, 1, 0)
                intTotalPointCodes += Global.Aldenor.Types.SwInteger.IIf(intReportCode = 8011, 1, 0)
                strPanelAddress = Data.SwDataRow.GetStringValue(drPoint, "PanelAddress").Trim
                If strPanelAddress <> String.Empty Then
                    ' The first non-empty address is kept, later addresses starting with "(" are
                    ' ignored, and any other different address changes the value to "(multiple)".
                    If strPanelAddressFirst = String.Empty Then
                        strPanelAddressFirst = strPanelAddress
                    ElseIf strPanelAddress.StartsWith("(") Then
                    ElseIf strPanelAddressFirst <> strPanelAddress Then
                        strPanelAddressFirst = "(multiple)"
                    End If
                End If
                ' Addresses are stored in upper case and deduplicated, so "a1" and "A1" give a
                ' single "A1". Addresses starting with "(" are never listed.
                If strPanelAddress <> String.Empty AndAlso Not strPanelAddress.StartsWith("(") AndAlso Not strPanelAddressList.Contains(strPanelAddress.ToUpper) Then
                    strPanelAddressList.Add(strPanelAddress.ToUpper)
                End If
            Next

            intTotalBsi = intTotalGcmCodes + intTotalPointCodes
            ' Joins the panel address array into a ; seperated string
            strPanelAddresses = Global.Aldenor.Types.SwList.Join(strPanelAddressList, "; ")
            ' A file with no rows gets only its name and a zero count, which avoids dividing by
            ' zero in the percent columns.
            If intTotalPoints = 0 Then
                arrLongRow = New String() { _
                        "", _
                        strSsfFileName, _
                        "0", _
                        "", _
                        "", _
                        "", _
                        "", _
                        "", _
                        "", _
                        "", _
                        "" _
                }
            Else
                ' The leading empty value takes slot 0, so the ten columns line up with numbering
                ' from 1. For example, 3 exceptions among 12 points passes 0.25 to the percent
                ' formatter with one decimal.
                arrLongRow = New String() { _
                        "", _
                        strSsfFileName, _
                        intTotalPoints.ToString, _
                        strPanelAddresses, _
                        Global.Aldenor.Types.SwString.StrNumNotZero(intTotalExceptions), _
                        Global.Aldenor.Types.SwString.StrNumNotZeroPercent(intTotalExceptions / intTotalPoints, 1), _
                        "", _
                        Global.Aldenor.Types.SwString.StrNumNotZero(intTotalGcmCodes), _
                        Global.Aldenor.Types.SwString.StrNumNotZero(intTotalPointCodes), _
                        Global.Aldenor.Types.SwString.StrNumNotZero(intTotalBsi), _
                        Global.Aldenor.Types.SwString.StrNumNotZeroPercent(intTotalBsi / intTotalPoints, 1) _
                }
            End If
            Office.SwExcel.ManualReports.CsvEmitRow(sbCsv, oColumnDefinitions, arrLongRow)
        Next

        ' Opening, formatting and saving follow the block report, except that this report uses
        ' portrait orientation and no summary grouping.
        myExcel = Office.SwExcel.Application.OpenCsvFromString(sbCsv.ToString, IO.SwFile.ApplicationPathWithTrailingSlash & "Temp\Signal Point Exception Report.csv", strError)
        mySheet = Office.SwExcel.Workbook.GetActiveWorksheet(myExcel)
        If mySheet Is Nothing Then
            ' No Worksheet - Error already logged
            ' Leave excel open
        Else
            Office.SwExcel.ManualReports.CsvBoldHeadingRow(mySheet)
            Office.SwExcel.ManualReports.SetColumnFormats(mySheet, oColumnDefinitions)
            Office.SwExcel.ManualReports.SetPageSetup(mySheet, Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait)

            If boolMakeVisible Then
                mySheet.Application.Visible = True
            End If

            If strSaveAsExcelFileName <> String.Empty Then
                strError = Office.SwExcel.Workbook.SaveAs(myExcel, strSaveAsExcelFileName)
                If strError <> String.Empty Then
                    ' Leave excel open
                Else
                    ' As in the block report, Excel is shut down only after a successful save of a
                    ' report that is not shown.
                    If Not boolMakeVisible Then
                        ' Close and shutdown excel
                        ' Last resort: kill the process that was opened by this process
                        myExcel.Application.DisplayAlerts = False
                        Dim myApplication As Microsoft.Office.Interop.Excel.Application = myExcel.Application
                        myExcel.Close()
                        Office.SwExcel.Application.ShutdownApplication(myApplication) ' Shutdown Application and Kill Process created by startup
                    End If
                End If

            End If
        End If

        ' Runs on every path, including those that left Excel open.
        Office.SwExcel.Application.KillAllDeadInstances()
        Return strError
    End Function

End Class
End Namespace
