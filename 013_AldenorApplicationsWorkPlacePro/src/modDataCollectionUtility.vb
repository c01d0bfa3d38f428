' Copies log records into per-log tables of a local database, taking them either from a station's
' archive database over HTTP or from a Niagara XML export, and manages those local tables.
' GetLogDataFromStation drives the work. It reads the newest local timestamp and row count,
' fetches records past that point, turns each one into an INSERT through GetLogDataTableSqlInsert,
' and then purges rows by the form's retention setting. GetLogDataTableSqlCreateTable supplies the
' table layouts, and its column widths match the truncation lengths used by the insert builder.
' DetermineExistingTables marks which station tree nodes already have a local table. The module
' fields pass the status form and progress counters from GetLogDataFromStation to the web request
' callback, so the status form must be assigned before the request starts.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Xml
Imports Aldenor.Data
Imports Aldenor.Net
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Types
Imports Aldenor.Xml

Module modDataCollectionUtility

    ''' <summary>
    ''' Status form read by GetArchiveLogDataCallback. GetLogDataFromStation assigns it just before
    ''' the archive query so the callback can update the label and read the Abort flag.
    ''' </summary>
    Private mvarStatusForm As frmDataCollectionStatus
    ''' <summary>
    ''' Number of extra dots shown after "Requesting Records..". It cycles 0, 1, 2, 3 and then back
    ''' to 0.
    ''' </summary>
    Private intExtraDotCount As Integer
    ''' <summary>
    ''' Counts callback invocations. Nothing in this module resets it, so the dot animation carries
    ''' on from where an earlier request stopped.
    ''' </summary>
    Private intCallbackCount As Integer

    ''' <summary>
    ''' Builds the CREATE TABLE statement for one log table, or returns an empty string for
    ''' LogType.None, which callers treat as "not a log". The VARCHAR widths here match the Left()
    ''' lengths in GetLogDataTableSqlInsert, so a change to one needs the same change in the other.
    ''' For example, an Analog log named T1 yields CREATE TABLE [T1] ([TStamp] DATETIME, [Value]
    ''' FLOAT, [Status] VARCHAR(50)).
    ''' </summary>
    Private Function GetLogDataTableSqlCreateTable(strTableName As String, logType As LogType) As String
        Dim strFields As String
        Select Case logType
        Case LogType.None
            Return String.Empty

        Case LogType.Boolean
            strFields = "[Value] BIT, [Status] VARCHAR(50)"

        ' Integer and Multistate share one layout, and GetLogDataTableSqlInsert also fills them in
        ' the same branch.
        Case LogType.Integer, LogType.Multistate
            strFields = "[Value] INTEGER, [Status] VARCHAR(50)"

        Case LogType.Analog
            strFields = "[Value] FLOAT, [Status] VARCHAR(50)"

        Case LogType.String
            strFields = "[Value] VARCHAR(255), [Status] VARCHAR(50)"

        Case LogType.Audit
            strFields = "[UserName] VARCHAR(40), [Source] VARCHAR(255), [AuditAction] VARCHAR(255)"

        Case LogType.Error
            strFields = "[Severity] VARCHAR(32), [Source] VARCHAR(255), [Message] VARCHAR(255), [StackTrace] VARCHAR(255)"

        Case LogType.App
            strFields = "[EventSwid] VARCHAR(255), [MessageText] VARCHAR(255)"

        Case LogType.Alert
            strFields = "[AlertSwid] VARCHAR(255), [NotificationClass] INTEGER, " & _
                       " [Priority] INTEGER, [AlertType] VARCHAR(30), [MessageText] VARCHAR(255), [NotifyType] VARCHAR(30)," & _
                       " [AlertLimit] FLOAT, [AckSource] VARCHAR(100), [TimeOfAck] DATETIME, [SecurityGroups] INTEGER, [ID] INTEGER"

        Case LogType.Event
            strFields = "[EventSwid] VARCHAR(255), [NotificationClass] INTEGER, " & _
                       " [Priority] INTEGER, [EventType] VARCHAR(30), [MessageText] VARCHAR(255), [NotifyType] VARCHAR(30)," & _
                       " [AckRequired] BIT, [FromState] VARCHAR(30), [ToState] VARCHAR(30), [Status] VARCHAR(100)," & _
                       "[NewValue] FLOAT, [SetpointValue] FLOAT, [ErrorLimit] FLOAT, [Deadband] FLOAT, [EventCount] INTEGER," & _
                       " [ExtEventType] VARCHAR(100), [ExtEventData] VARCHAR(100), [AckSource] VARCHAR(100), [TimeOfAck] DATETIME," & _
                       " [SecurityGroups] INTEGER, [ProxySwid] VARCHAR(255), [ID] INTEGER"

        End Select

        ' TStamp is always the first column, and the insert builder relies on this by putting the
        ' timestamp first in both its field list and its value list.
        Return "CREATE TABLE [" & strTableName & "] ([TStamp] DATETIME, " & strFields & ")"
    End Function

    ''' <summary>
    ''' Creates the local table for a log through a connection and returns "" on success or a
    ''' readable message. Database failures come back through the strError argument of
    ''' ExecuteNonQuery, not as exceptions.
    ''' </summary>
    Public Function CreateLogDataTable( _
        snode As StationNode, _
        conn As SwDbConnection) As String

        If snode Is Nothing Then Return "There is no selected log object node"
        If conn Is Nothing Then Return "There is no database selected"

        Dim strSql As String = modDataCollectionUtility.GetLogDataTableSqlCreateTable( _
            snode.TableNameLocal, snode.LogType)
        If strSql = "" Then Return snode.FullPathSwid & " is not a log"

        Dim strError As String = ""
        conn.ExecuteNonQuery(strSql, strError)

        If strError <> "" Then Return "Unable to create table: " & strError

        ' This is set only after the statement succeeds, so a failed create leaves the node marked
        ' as having no local table.
        snode.LocalTableExists = True
        Return ""
    End Function

    ''' <summary>
    ''' Works like the connection overload but runs on a command that is already open. This lets
    ''' GetLogDataFromStation create a missing table without closing and reopening its local
    ''' connection.
    ''' </summary>
    Public Function CreateLogDataTable( _
        snode As StationNode, _
        cmd As SwDbCommand) As String

        If snode Is Nothing Then Return "There is no selected log object node"
        If cmd Is Nothing Then Return "There is no database selected"

        Dim strSql As String = modDataCollectionUtility.GetLogDataTableSqlCreateTable( _
            snode.TableNameLocal, snode.LogType)
        If strSql = "" Then Return snode.FullPathSwid & " is not a log"

        Dim strError As String = ""
        cmd.ExecuteNonQuery(strSql, strError)

        If strError <> "" Then Return "Unable to create table: " & strError

        snode.LocalTableExists = True
        Return ""
    End Function

    ''' <summary>
    ''' Removes all rows from the log's local table but keeps the table. Returns "" on success or a
    ''' message that includes the database error.
    ''' </summary>
    Public Function ClearLogDataTable( _
        snode As StationNode, _
        conn As SwDbConnection) As String

        If snode Is Nothing Then Return "There is no selected log object node"
        If conn Is Nothing Then Return "There is no database selected"

        Dim strSql As String = "DELETE * FROM [" & snode.TableNameLocal & "]"

        Dim strError As String = ""
        conn.ExecuteNonQuery(strSql, strError)

        If strError <> "" Then Return "Unable to clear table: " & strError

        Return ""
    End Function

    ''' <summary>
    ''' Drops the log's local table. LocalTableExists is not changed here, so callers that show
    ''' table state have to refresh it, for example through DetermineExistingTables.
    ''' </summary>
    Public Function DeleteLogDataTable( _
        snode As StationNode, _
        conn As SwDbConnection) As String

        If snode Is Nothing Then Return "There is no selected log object node"
        If conn Is Nothing Then Return "There is no database selected"

        Dim strSql As String = "DROP TABLE [" & snode.TableNameLocal & "]"

        Dim strError As String = ""
        conn.ExecuteNonQuery(strSql, strError)

        If strError <> "" Then Return "Unable to delete table: " & strError

        Return ""
    End Function

    ''' <summary>
    ''' Produces a statement that creates the new table from every row of the old one. The old table
    ''' is left in place.
    ''' </summary>
    Public Function GetLogDataTableSqlRenameTable( _
        strTableNameOld As String, _
        strTableNameNew As String) As String

        ' MSACCESS does not support the usual command
        ' So instead, we will clone the table's data to a new table
        Return "SELECT * INTO [" + strTableNameNew + "] FROM [" + strTableNameOld + "]"
    End Function

    ''' <summary>
    ''' Copies the node's local table to the name it would have under strNewNodeAlias. Unlike the
    ''' other table helpers, which add a description, this returns the raw database error text, or
    ''' "" on success. The old table remains, and LocalTableExists is not touched.
    ''' </summary>
    Public Function RenameLogDataTable(
        snode As StationNode,
        strNewNodeAlias As String,
        conn As SwDbConnection) As String
        If snode Is Nothing Then Return "There is no selected log object node"
        If conn Is Nothing Then Return "There is no database selected"

        Dim strSql As String = GetLogDataTableSqlRenameTable(snode.TableNameLocal(), snode.TableNameLocal(strNewNodeAlias))

        Dim strError As String = ""
        conn.ExecuteNonQuery(strSql, strError)

        Return strError
    End Function
    ''' <summary>
    ''' Marks which station tree nodes have a local table and returns True when a scan was done. It
    ''' first asks for the table catalog and matches each name to a node. When no catalog comes back
    ''' and boolTryBruteForce is set, it probes every log node recursively with TableExists instead.
    ''' If the connection cannot be opened, or there is no catalog and brute force is off, the
    ''' function returns its default False.
    ''' </summary>
    Public Function DetermineExistingTables( _
        frm As frmDataCollectionUtility, _
        boolTryBruteForce As Boolean) As Boolean

        Dim strError As String
        Dim conn As SwDbConnection
        Dim cmd As SwDbCommand
        Dim astrTableNames() As String
        Dim strTableName As String
        Dim stree As StationTree
        Dim snode As StationNode

        frm.Cursor = Cursors.WaitCursor

        stree = frm.StationTree
        stree.BeginUpdate()
        ' All flags are cleared first, so nodes whose tables have gone do not keep a stale True.
        ' Only nodes found below are set again.
        stree.ClearLocalTableExistsFlags()
        ' LookedForLocalTables becomes True only on the catalog path. A brute-force scan or a
        ' failure leaves it False.
        frm.LookedForLocalTables = False
        frm.IsDirty = True

        conn = frm.DbConnection
        cmd = conn.Open(strError)
        ' The GoTo skips the scan, but EarlyExit still closes the connection, ends the tree update
        ' and restores the cursor.
        If strError <> "" Then GoTo EarlyExit

        astrTableNames = cmd.GetTableCatalog(strError)
        If astrTableNames IsNot Nothing Then
            For Each strTableName In astrTableNames
                snode = stree.FindNodeByLocalTableName(strTableName)
                ' Catalog names with no matching node in the tree are ignored.
                If snode IsNot Nothing Then snode.LocalTableExists = True
            Next
            frm.LookedForLocalTables = True

            DetermineExistingTables = True

        ElseIf boolTryBruteForce Then
            ' Only the top-level nodes are iterated here; the private overload recurses into their
            ' children.
            For Each snode In stree.TreeView.Nodes
                modDataCollectionUtility.DetermineExistingTables(snode, cmd)
            Next

            DetermineExistingTables = True

        End If

EarlyExit:
        If conn IsNot Nothing Then conn.Close()
        stree.EndUpdate(False)
        frm.Cursor = Cursors.Default
    End Function

    ''' <summary>
    ''' Walks a node and all of its descendants, sending one TableExists query for each log node.
    ''' Non-log nodes are only traversed, and their flag is left as it was.
    ''' </summary>
    Private Sub DetermineExistingTables( _
        snode As StationNode, _
        cmd As SwDbCommand)
        If snode.IsLog Then
            snode.LocalTableExists = cmd.TableExists(snode.TableNameLocal)
        End If

        For Each node As StationNode In snode.Nodes
            modDataCollectionUtility.DetermineExistingTables(node, cmd)
        Next
    End Sub

    ''' <summary>
    ''' Progress callback passed to the archive web request. Each call pumps the message loop so the
    ''' status form stays responsive, and it returns the form's Abort flag, or False when there is
    ''' no form. The label is rewritten only when the counter's low 16 bits are zero, which is once
    ''' every 65,536 calls. Call 65,536 shows one extra dot, call 131,072 shows two, and the fourth
    ''' update wraps back to none.
    ''' </summary>
    Private Function GetArchiveLogDataCallback( _
        intBytesRead As Integer) As Boolean

        intCallbackCount += 1
        If (intCallbackCount And &HFFFF&) = 0 Then
            intExtraDotCount = (intExtraDotCount + 1) Mod 4
            If mvarStatusForm IsNot Nothing Then mvarStatusForm.lblStatus.Text = "Requesting Records.." & SwString.StrRepeat(".", intExtraDotCount)
        End If

        Application.DoEvents()

        If mvarStatusForm IsNot Nothing Then
            Return mvarStatusForm.Abort
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Wraps the formatted date in single quotes so it can go straight into the WHERE clause of the
    ''' archive query. Only the station query uses this; local SQL dates go through
    ''' SwString.StrSqlDate.
    ''' </summary>
    Private Function CloudscapeFormatDate(dtDate As Date) As String
        Return "'" + SwDate.Format(dtDate, "yyyy-mm-dd hh:mm:ss") + "'"
    End Function

    ''' <summary>
    ''' Pulls new records for one log node into its local table and returns the messages produced,
    ''' indented by intMessageIndentLevel. The steps run in order: validate the inputs for the
    ''' chosen source, open the local database, and read the newest local timestamp and row count.
    ''' Next it derives the time bound and record limit from the retention mode, fetches records
    ''' from the station or the XML file, inserts them, and purges. Any early failure jumps to
    ''' EarlyExit, which skips the purge but still closes the connection and clears the status form.
    ''' </summary>
    Public Function GetLogDataFromStation(
        frm As frmDataCollectionUtility,
        snode As StationNode,
        intMessageIndentLevel As Integer) As SwMessageCollection
        Dim colMessages As New SwMessageCollection With {.IndentLevel = intMessageIndentLevel}
        Dim saddr As StationAddressInfo
        Dim dbconnLocal As SwDbConnection
        Dim dbcmdLocal As SwDbCommand
        Dim drTableStats As DataRow

        Dim strSql As String
        Dim strError As String

        Dim dtmAnchor As Date
        Dim dtmNewestArchiveRecord As Date
        Dim intLocalRecordCount As Integer
        Dim intArchivedRecordCount As Integer
        Dim intNewRecordsRequested As Integer
        Dim intNewRecordsAdded As Integer
        Dim boolAdd As Boolean
        Dim strResults As String

        Dim strFullUrl As String
        Dim wrpFromArchive As SwWebRequestParameters
        Dim node_resp As XmlElement
        Dim node_e As XmlElement
        Dim node_p As XmlNodeList
        Dim xmldocResults As XmlDocument
        Dim ele As XmlElement
        Dim boolNewRecord As Boolean

        If snode Is Nothing Then
            colMessages.Add(
                New SwMessage(
                    "There is no selected log object node",
                    SwMessageType.Error, 0))
            GoTo EarlyExit
        End If

        dbconnLocal = frm.DbConnection
        If dbconnLocal Is Nothing Then
            colMessages.Add(New SwMessage("There is no local database specified", SwMessageType.Error, 0))
            GoTo EarlyExit
        End If

        ' Only the inputs for the selected source are checked. saddr is assigned only in the
        ' STATION case and used only in the STATION branch below.
        Select Case frm.CollectFrom
            Case "STATION"
                saddr = DirectCast(frm.lbxStation.SelectedItem, StationAddressInfo)
                If saddr Is Nothing Then
                    colMessages.Add(new SwMessage("There is no station address specified", SwMessageType.Error, 0))
                    GoTo EarlyExit
                End If

            Case "XML"
                If frm.NiagaraXmlDocument Is Nothing
                    colMessages.Add(new SwMessage("There is no Niagara Xml File specified", SwMessageType.Error, 0))
                    GoTo EarlyExit
                End If
        End Select

        dbcmdLocal = dbconnLocal.Open(strError)
        If strError <> "" Then
            colMessages.Add(New SwMessage("Unable to connect to local database: " & strError, SwMessageType.Error, 0))
            GoTo EarlyExit
        End If

        strSql = "SELECT Max(TStamp) AS MaxTStamp, Count(TStamp) AS RecordCount" & _
                 " FROM [" + snode.TableNameLocal + "]"
        drTableStats = dbcmdLocal.ExecuteDataRow(strSql, "TableStats", strError)
        ' A failed read is taken to mean the table is missing, so the table is created on the open
        ' command. dtmAnchor and intLocalRecordCount then keep their default values.
        If drTableStats Is Nothing Then
            strError = CreateLogDataTable(snode, dbcmdLocal)
            If strError <> "" Then
                colMessages.Add(
                    new SwMessage(
                        "Unable to make local table '" & snode.TableNameLocal & "': " & strError,
                        SwMessageType.Error, 0))
                GoTo EarlyExit
            Else
                colMessages.Add(
                    new SwMessage(
                        "Made local table '" & snode.TableNameLocal & "'.",
                        SwMessageType.Informational, 0))
            End If
        Else
            ' MaxTStamp becomes the anchor that bounds the fetch, and RecordCount is used later by
            ' the RECORDS purge.
            dtmAnchor            = SwDate.CDate(drTableStats("MaxTStamp"))
            intLocalRecordCount  = CType(drTableStats("RecordCount"), Integer)
        End If

        ' Sets the lower time bound and the record limit for the fetch. DAYS uses the later of
        ' "now minus RetainNDays" and the newest local row. For example, with RetainNDays 7, a run
        ' at noon on day 10 and a newest local row on day 8, the bound is day 8; with an empty
        ' local table it would be noon on day 3. RECORDS limits the fetch to RetainNRecords rows
        ' past the local anchor. FOREVER and any other value use only the anchor, with no limit.
        Select Case frm.RetainFor
        Case "DAYS"
            intNewRecordsRequested = 0
            dtmNewestArchiveRecord = Now.AddDays(-frm.RetainNDays)
            If dtmAnchor <> SwDate.EmptyDate Then
               dtmNewestArchiveRecord = SwDate.Max(dtmNewestArchiveRecord, dtmAnchor)
            End If

        Case "RECORDS"
            intNewRecordsRequested = frm.RetainNRecords
            dtmNewestArchiveRecord = dtmAnchor

        Case "FOREVER"
            intNewRecordsRequested = 0
            dtmNewestArchiveRecord = dtmAnchor

        Case Else
            intNewRecordsRequested = 0
            dtmNewestArchiveRecord = dtmAnchor
        End Select

        ' For the station source, the insert builder upper-cases the tag names unless the form
        ' says the export uses lower-case tags.
        boolNewRecord = not frm.LowercaseXmlTags
        Select Case frm.CollectFrom
        Case "STATION"
            strSql = "SELECT * FROM " & snode.TableNameArchive(frm.ArchiveDatabaseName)
            ' Only rows newer than the lower bound are requested, so the
            ' newest row already held locally is not fetched a second time.
            If dtmNewestArchiveRecord <> SwDate.EmptyDate Then _
                strSql &= " WHERE TStamp > " & CloudscapeFormatDate(dtmNewestArchiveRecord)
            strSql &= " ORDER BY TStamp DESC"
            ' Spaces are replaced with %20 because the SQL is placed directly in the query string
            ' of the request URL.
            strSql = strSql.Replace(" ", "%20")

            ' This must be assigned before the web request starts, because
            ' GetArchiveLogDataCallback reads it during the download.
            mvarStatusForm = frm.StatusForm
            If frm.StatusForm IsNot Nothing Then
                frm.StatusForm.lblStatus.Text = "Requesting Records..."
                frm.StatusForm.pbProgressBar.Value = 0
            End If

            ' Optionally calls the log's archive command at the station first. A failure here is
            ' recorded only as a warning, and the query below still runs.
            If frm.CommandLogsToArchive Then
                If frm.StatusForm IsNot Nothing Then frm.StatusForm.lblStatus.Text = "Commanding Log..."
                strFullUrl = "http://" & saddr.Url & _
                    "/command/invoke?swid=/" & snode.FullPathSwid("/") & _
                    "&command=archive"
                wrpFromArchive = New SwWebRequestParameters(strFullUrl, saddr.UserID, saddr.Password, 60 * 60 * 1000, "", Nothing)
                strResults = SwWebRequest.MakeWebRequestToString(wrpFromArchive, strError)
                If strError <> "" Then
                    colMessages.Add(
                        New SwMessage(
                            "Unable to command Log to Archive: " & strError,
                            SwMessageType.Warning, 0
                        )
                    )
                Else
                    colMessages.Add(
                        New SwMessage(
                            "Commanded Log to Archive." & strError,
                            SwMessageType.Informational, 0
                        )
                    )
                End If
            End If

            ' The limit is the record count in RECORDS mode and "none" otherwise. Because the
            ' query sorts by TStamp descending, a limit of 500 returns the 500 newest rows past
            ' the bound.
            strFullUrl = "http://" + saddr.Url + _
                "/appdb/query?sql=" & strSql & _
                "&content-type=text/xml" & _
                "&limit=" & SwString.IIf(intNewRecordsRequested > 0, intNewRecordsRequested.ToString(), "none")
            wrpFromArchive = New SwWebRequestParameters(
                strFullUrl, saddr.UserID, saddr.Password, 60 * 60 * 1000, "c:\temp\data.xml",
                AddressOf modDataCollectionUtility.GetArchiveLogDataCallback)
            ' A failed query ends the run with an error message before any rows are inserted.
            xmldocResults = SwWebRequest.MakeWebRequestToXml(wrpFromArchive, strError)
            If xmldocResults Is Nothing Then
                colMessages.Add(New SwMessage("Unable to query archive database: " & strError, SwMessageType.Error, 0))
                GoTo EarlyExit
            End If

            ' Each child of the response's document element is one record, so the child count is
            ' reported as the number of records retrieved.
            colMessages.Add(
                New SwMessage(
                    "Retrieved " & xmldocResults.DocumentElement.ChildNodes.Count.ToString() & _
                    " new record" & SwString.StrPlural(xmldocResults.DocumentElement.ChildNodes.Count) & _
                    " from the archive database.",
                    SwMessageType.Informational, 0))

            node_resp = xmldocResults.DocumentElement


        ' For the Niagara XML export, ordinary logs are found by their path in the document, while
        ' notification tables are read through a separate lookup by element name.
        Case "XML"
            If not snode.IsNotificationTable
                ele = snode.FindNodeInNiagaraXml(frm.NiagaraXmlDocument)
                If ele Is Nothing
                    colMessages.Add(
                        New SwMessage(
                            "Unable to find Log '" & snode.FullPathSwid & "' in Niagara Xml file",
                            SwMessageType.Error, 0))
                    GoTo EarlyExit
                End If

                node_resp = VeltaLiaNiagaraXmlFile.Logs.GetDataNodeFromLog(ele)
                If node_resp Is Nothing
                    colMessages.Add(
                        New SwMessage(
                            "Unable to find Data Records in Log '" & snode.FullPathSwid & "' in Niagara Xml file",
                            SwMessageType.Error, 0))
                    GoTo EarlyExit
                End If
            Else
                node_resp = VeltaLiaNiagaraXmlFile.Logs.GetNotificationTableData(frm.NiagaraXmlDocument, snode.NotificationXmlElementName)
                If node_resp is Nothing
                    colMessages.Add(
                        New SwMessage(
                            "Unable to find Data Records for Table '" & snode.NodeName  & "' in Niagara Xml file",
                            SwMessageType.Error, 0))
                    GoTo EarlyExit
                End If
            End If
            ' XML exports always use the tag names exactly as written in GetLogDataTableSqlInsert,
            ' whatever the form's LowercaseXmlTags setting.
            boolNewRecord = False
        End Select

        ' The progress bar counts every record examined, including the ones skipped as too old, so
        ' its maximum is the full child count.
        If frm.StatusForm IsNot Nothing Then
            frm.StatusForm.lblStatus.Text = "Adding Records..."

            frm.StatusForm.pbProgressBar.Minimum = 0
            frm.StatusForm.pbProgressBar.Maximum = node_resp.ChildNodes.Count
            frm.StatusForm.pbProgressBar.Value = 0
        End If

        node_p = node_resp.ChildNodes()
        ' Walks the records from last to first. The station query returns newest first, so this
        ' inserts the oldest row first.
        For intIndex As Integer = node_p.Count - 1 To 0 Step -1
            node_e = node_p(intIndex)

            boolAdd = False
            ' Only XML records are filtered here, because the station query already applied the
            ' time bound. A record older than the bound sets boolAdd, and such records are
            ' skipped. With the bound on day 8, a record stamped day 7 is skipped, while records
            ' stamped day 8 or day 9 are inserted.
            If frm.CollectFrom = "XML" Then
                If VeltaLiaNiagaraXmlFile.Logs.GetTimestampFromLogRecord(node_e) < dtmNewestArchiveRecord _
                    Then boolAdd = True
            End If

            If Not boolAdd Then
                ' The last argument selects Access date formatting when the local provider is
                ' Access OLE DB.
                strSql = GetLogDataTableSqlInsert(
                    snode.TableNameLocal,
                    snode.LogType,
                    node_e,
                    boolNewRecord,
                    dbconnLocal.NetProvider = SwDbNetProvider.AccessOleDb
                )

                ' An empty statement, as returned for LogType.None, is skipped and not counted. A
                ' failed insert stops the whole run: earlier rows stay in place and the purge is
                ' skipped.
                If strSql <> "" Then
                    dbcmdLocal.ExecuteNonQuery(strSql, strError)
                    If strError <> "" Then
                        colMessages.Add(
                            New SwMessage(
                                SwString.StrSqlErrorMsg("Unable to add record to local database", strError, strSql),
                                SwMessageType.Error, 0))
                        GoTo EarlyExit
                    End If
                    intNewRecordsAdded += 1
                End If
            End If

            ' This counts records examined, not records inserted, and it drives the progress bar.
            intArchivedRecordCount += 1
            If frm.StatusForm IsNot Nothing Then frm.StatusForm.pbProgressBar.Value = intArchivedRecordCount
            Application.DoEvents()
            ' Abort ends only this loop; the summary message and the retention purge below still
            ' run.
            If frm.StatusForm IsNot Nothing AndAlso frm.StatusForm.Abort Then Exit For
        Next

        colMessages.Add(
            New SwMessage(
                "Added " & intNewRecordsAdded.ToString() & _
                " record" & SwString.StrPlural(intNewRecordsAdded) & _
                " to the local database.",
                SwMessageType.Informational, 0))

        'and now clear out some old ones?
        Select Case frm.RetainFor
        ' Deletes rows older than "now minus RetainNDays", with the cutoff recomputed from Now
        ' rather than from the local anchor. A RetainNDays of zero or less skips the purge.
        ' intNewRecordsRequested is reused to hold the number of rows deleted.
        Case "DAYS"
            If frm.RetainNDays > 0 Then
                dtmNewestArchiveRecord = Now.AddDays(-frm.RetainNDays)

                strSql = "DELETE FROM [" + snode.TableNameLocal + "]" & _
                         " WHERE TStamp < " & _
                         SwString.StrSqlDate(dtmNewestArchiveRecord, (dbconnLocal.NetProvider = SwDbNetProvider.AccessOleDb))
                intNewRecordsRequested = dbcmdLocal.ExecuteNonQuery(strSql, strError)
                If strError <> "" Then
                    colMessages.Add(new SwMessage("Unable to purge older records from local database: " & strError, SwMessageType.Error, 0))
                Else
                    colMessages.Add(
                        new SwMessage(
                            "Purged " & _
                            intNewRecordsRequested.ToString() & _
                            " older records from the local database.",
                            SwMessageType.Informational, 0))
                End If
            End If

        Case "RECORDS"
            If frm.RetainNRecords > 0 Then
                ' The excess is the rows present before this run plus the rows just added, minus
                ' the limit. With 90 local rows, 30 added and a limit of 100, the excess is 20, so
                ' the 20 oldest rows by TStamp are removed. A result of zero or less skips the
                ' purge.
                intNewRecordsRequested = intLocalRecordCount + intNewRecordsAdded - frm.RetainNRecords
                If intNewRecordsRequested > 0 Then
                    strResults = "[" + snode.TableNameLocal + "]"
                    ' The inner TOP query picks the oldest rows, and the outer DELETE matches them
                    ' on TStamp. Any row sharing a timestamp with one of the picked rows is
                    ' therefore deleted with it.
                    strSql =	"DELETE " + strResults + _
                             "  FROM (SELECT TOP " + intNewRecordsRequested.ToString() + " *" + _
                             " FROM " + strResults + " ORDER BY TStamp ASC) AS t1" + _
                             " WHERE " + strResults + ".TStamp = t1.TStamp"

                    ' The row count from ExecuteNonQuery replaces the computed excess, so the
                    ' message reports how many rows the database actually deleted.
                    intNewRecordsRequested = dbcmdLocal.ExecuteNonQuery(strSql, strError)
                    If strError <> "" Then
                        colMessages.Add(new SwMessage("Unable to purge older records from local database: " & strError, SwMessageType.Error, 0))
                    Else
                        colMessages.Add(
                            new SwMessage(
                                "Purged " & _
                                intNewRecordsRequested.ToString() & _
                                " older records from the local database.",
                                SwMessageType.Informational, 0))
                    End If
                End If
            End If

        Case "FOREVER"
        Case Else
        End Select

' Every path reaches this point, including early failures. The connection is closed whenever a
' connection object was obtained.
EarlyExit:
        If dbconnLocal IsNot Nothing Then dbconnLocal.Close()

        If frm.StatusForm IsNot Nothing Then
            frm.StatusForm.lblStatus.Text = ""
            frm.StatusForm.pbProgressBar.Value = 0
        End If

        Return colMessages
    End Function

    ''' <summary>
    ''' Builds one INSERT statement for an XML record, or returns "" for LogType.None. Child element
    ''' names go through SwString.ToUpper with boolUppercaseTags, so upper-case exports can be
    ''' matched. Text values are cut to the column widths used by GetLogDataTableSqlCreateTable, and
    ''' numeric fields are parsed with 0 as the fallback argument. The timestamp is always the first
    ''' value, matching the first name in the field list.
    ''' </summary>
    Private Function GetLogDataTableSqlInsert(strTableName As String, ltLogType As LogType, xmlRecord As XmlElement, boolUppercaseTags As Boolean, boolUseMsAccessFormat As Boolean) As String
        Dim strSql As String = ""
        Dim strValue As String

        Dim strFields As String = ""
        Dim strStatus As String
        Dim strTemp As String

        Dim dtmTStamp As Date = SwXml.GetChildNodeTextAsDate(xmlRecord, SwString.ToUpper("tstamp", boolUppercaseTags))
        ' The timestamp literal and its trailing comma are prepared before the Select, so every
        ' branch only appends the values that follow it.
        strSql = SwString.StrSqlDate(dtmTStamp, boolUseMsAccessFormat) & ","

        Select Case ltLogType
        Case LogType.None
            Return String.Empty

        Case LogType.Boolean
            strValue = SwXml.GetChildNodeText(xmlRecord, SwString.ToUpper("value", boolUppercaseTags), "")
            strStatus = SwXml.GetChildNodeText(xmlRecord, SwString.ToUpper("status", boolUppercaseTags), "")
            strFields = "[TStamp], [Value], [Status]"
            ' "True" becomes 1 and "False" becomes 0. Text that cannot be converted to Boolean,
            ' including an empty or missing element, makes CType throw and is stored as 0.
            Try
                strSql &= CType(CType(IIf(CType(strValue, Boolean) = True, 1, 0), Integer), String)
            Catch
                strSql &= "0"
            End Try
            strSql &= "," & SwString.StrSql(strStatus)

        Case LogType.Integer, LogType.Multistate, LogType.Analog, LogType.String
            strValue = SwXml.GetChildNodeText(xmlRecord, SwString.ToUpper("value", boolUppercaseTags), "")
            strStatus = SwXml.GetChildNodeText(xmlRecord, SwString.ToUpper("status", boolUppercaseTags), "")
            strFields = "[TStamp], [Value], [Status]"
            'Across provider.  A String is a string.  A string is 255 char max, longer strings will be truncated to fit ODBC
            If ltLogType = LogType.String Then
                strSql &= SwString.StrSql(Left(strValue, 255))
            Else
                ' Numeric types go through SqlNumericLiteral, so a value such as "12.5" is written
                ' as an unquoted number whatever the current culture.
                strSql &= SqlNumericLiteral(strValue)
            End If
            strSql &= "," & SwString.StrSql(strStatus)

        Case LogType.Audit
            strFields = "[TStamp], [UserName], [Source], [AuditAction]"
            ' In the remaining branches, values are appended with no commas between them. Only the
            ' last call in each branch passes True as the final argument of StrSqlParam, and that
            ' argument controls the separator after each value.
            strTemp = SwString.StrSqlParam( _
                Left(SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("userName", boolUppercaseTags), ""), 40), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("source", boolUppercaseTags), ""), 255), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("auditAction", boolUppercaseTags), ""), 255), True)
            strSql = strSql & strTemp

        Case LogType.Error
            strFields = "[TStamp], [Severity], [Source], [Message], [StackTrace]"
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("severity", boolUppercaseTags), ""), 32), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
                xmlRecord, SwString.ToUpper("source", boolUppercaseTags), ""), 255), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
                xmlRecord, SwString.ToUpper("message", boolUppercaseTags), ""), 255), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
                xmlRecord, SwString.ToUpper("stackTrace", boolUppercaseTags), ""), 255), True)
            strSql = strSql & strTemp

        Case LogType.App
            strFields = "[TStamp], [EventSwid], [MessageText]"
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("eventSwid", boolUppercaseTags), ""), 255), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("messageText", boolUppercaseTags), ""), 255), True)
            strSql = strSql & strTemp

        Case LogType.Alert
            strFields = "[TStamp], [AlertSwid], [NotificationClass], [Priority], [AlertType], [MessageText], [NotifyType], [AlertLimit], [AckSource], [TimeOfAck], [SecurityGroups], [ID]"
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("alertSwid", boolUppercaseTags), ""), 255), False)
            strSql = strSql & strTemp
            ' SwInteger.Parse gets 0 as its fallback argument for missing or non-numeric text.
            strTemp = SwString.StrSqlParam(SwInteger.Parse( _
             SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("notificationClass", boolUppercaseTags), ""), 0, ""), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwInteger.Parse( _
             SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("priority", boolUppercaseTags), ""), 0, ""), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("alertType", boolUppercaseTags), ""), 30), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("messageText", boolUppercaseTags), ""), 255), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("notifyType", boolUppercaseTags), ""), 30), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwDouble.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("alertLimit", boolUppercaseTags), ""), 0.0#), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
               xmlRecord, SwString.ToUpper("ackSource", boolUppercaseTags), ""), 100), False)
            strSql = strSql & strTemp
            ' timeOfAck is a date, so the provider flag is passed on to pick Access or standard
            ' date formatting, just as for the timestamp.
            strTemp = SwString.StrSqlParam( _
                SwXml.GetChildNodeTextAsDate(xmlRecord, SwString.ToUpper("timeOfAck", boolUppercaseTags)), _
                boolUseMsAccessFormat, False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwInteger.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("securityGroups", boolUppercaseTags), ""), 0, ""), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwInteger.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("id", boolUppercaseTags), ""), 0, ""), True)
            strSql = strSql & strTemp

        Case LogType.Event
            strFields = "[TStamp], [EventSwid], [NotificationClass], [Priority], [EventType], [MessageText], [NotifyType], [AckRequired], [FromState], [ToState], [Status],[NewValue], [SetpointValue], [ErrorLimit], [DeadBand], [EventCount], [ExtEventType], [ExtEventData], [AckSource], [TimeOfAck], [SecurityGroups], [ProxySwid], [ID]"
            strTemp = SwString.StrSqlParam( _
                Left(SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("eventSwid", boolUppercaseTags), ""), 255), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwInteger.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("notificationClass", boolUppercaseTags), ""), 0, ""), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwInteger.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("priority", boolUppercaseTags), ""), 0, ""), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("eventType", boolUppercaseTags), ""), 30), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("messageText", boolUppercaseTags), ""), 255), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("notifyType", boolUppercaseTags), ""), 30), False)
            strSql = strSql & strTemp
            ' A missing ackRequired element falls back to False.
            strTemp = SwString.StrSqlParam( _
                SwXml.GetChildNodeTextAsBoolean(xmlRecord, SwString.ToUpper("ackRequired", boolUppercaseTags), False), _
                False, True)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("fromState", boolUppercaseTags), ""), 30), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("toState", boolUppercaseTags), ""), 30), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("status", boolUppercaseTags), ""), 100), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwDouble.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("newValue", boolUppercaseTags), ""), 0.0#), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwDouble.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("setpointValue", boolUppercaseTags), ""), 0.0#), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwDouble.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("errorLimit", boolUppercaseTags), ""), 0.0#), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwDouble.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("deadband", boolUppercaseTags), ""), 0.0#), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwInteger.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("eventCount", boolUppercaseTags), ""), 0, ""), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("extEventType", boolUppercaseTags), ""), 100), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("extEventData", boolUppercaseTags), ""), 100), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("ackSource", boolUppercaseTags), ""), 100), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam( _
                SwXml.GetChildNodeTextAsDate(xmlRecord, SwString.ToUpper("timeOfAck", boolUppercaseTags)), _
                boolUseMsAccessFormat, False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwInteger.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("securityGroups", boolUppercaseTags), ""), 0, ""), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(Left(SwXml.GetChildNodeText( _
             xmlRecord, SwString.ToUpper("proxySwid", boolUppercaseTags), ""), 255), False)
            strSql = strSql & strTemp
            strTemp = SwString.StrSqlParam(SwInteger.Parse( _
               SwXml.GetChildNodeText( xmlRecord, SwString.ToUpper("id", boolUppercaseTags), ""), 0, ""), True)
            strSql = strSql & strTemp

        End Select

    ' For each type, the field list and the value list are built in the same order. A column added
    ' to the create-table layout needs its name here and its value in the same position.
    Return "INSERT INTO [" + strTableName + "] (" + strFields + ") VALUES (" + strSql + ")"
End Function

    ''' <summary>
    ''' A value that parses is written with the invariant culture and the round-trip format, so
    ''' "12.5" stays 12.5 and "1e3" becomes 1000. Text that does not parse, and NaN or infinity,
    ''' become a quoted string literal instead; "abc", for example, is stored as text.
    ''' </summary>
    Private Function SqlNumericLiteral(strValue As String) As String
        Dim dblValue As Double
        If Double.TryParse(strValue, NumberStyles.Float, CultureInfo.InvariantCulture, dblValue) _
            AndAlso Not Double.IsNaN(dblValue) AndAlso Not Double.IsInfinity(dblValue) Then
            Return dblValue.ToString("R", CultureInfo.InvariantCulture)
        End If
        Return SwString.StrSql(strValue)
    End Function

    Private Function GetLogDataTableSqlPurge( _
    frm As frmDataCollectionUtility, _
        snode As StationNode _
    ) As String

    End Function

End Module
