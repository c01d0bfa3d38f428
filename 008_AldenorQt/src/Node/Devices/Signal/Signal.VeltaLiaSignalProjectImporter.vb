' Copies a signal project held in Btrieve tables into a project database opened through
' SwDbConnection. Each public import copies the source .DAT files into a temporary folder, points
' a BtrvOlePro object at the FILE.DDF dictionary in that folder, opens the destination, and hands
' each table to CopyBtrieveTableRecords. That routine empties the destination table and writes one
' INSERT per Btrieve record. A one-character prefix on each name in the field list picks how that
' field is converted, and asterisk fields go through a table-specific callback. Errors come back
' as strings, jump to the shared proc_exit label and are added to the returned
' SwMessageCollection.
Imports System.Text
Imports Aldenor.Data
Imports Aldenor.IO
Imports BtrvoleproLib
Imports Aldenor.Types
Imports System.Data.OleDb
Imports System.Windows.Forms

Namespace Node.Devices.Signal

    ''' <summary>
    ''' Holds only Shared members, so callers use the import functions without creating an instance;
    ''' no state is kept between calls.
    ''' </summary>
    Public Class VeltaLiaSignalProjectImporter

#Region "Signal Project Import"

        ''' <summary>
        ''' Signature for per-table converters used on fields marked with "*": it receives the open
        ''' Btrieve object, positioned on the current record, and the field name with its prefix
        ''' removed. It returns text that is appended to the VALUES list exactly as given.
        ''' </summary>
        Private Delegate Function CopyBtrieveTableRecordsCallback(ByVal b As BtrvOlePro, ByVal strFieldName As String) As String

        ''' <summary>
        ''' Imports the PROJECT, SITE, GATEWAY, PANEL and POINT tables in that order, then compacts
        ''' the destination after a full success. Problems are reported as messages in ml, which is
        ''' created when the caller passes none, rather than as exceptions or a return code.
        ''' </summary>
        Public Shared Function ImportProjectFromBtrieve(ByVal strSignalProjectFolder As String, _
                                                  ByVal strTempImportFolder As String, _
                                                  ByVal strSignalProjectMdbFileName As String, Optional ByVal ml As SwMessageCollection = Nothing) _
                                                  As SwMessageCollection

            Dim str As String = String.Empty
            Dim cmd As SwDbCommand = Nothing
            Dim bProjectWasImported As Boolean = False

            ' A caller-supplied collection lets several imports gather their messages into one
            ' list.
            If ml Is Nothing Then
                ml = New SwMessageCollection
            End If

            ' Copy the database into a temporary folder to import.
            Dim asrcFileNames As String()
            ' Every .DAT file in the project folder is copied, and the Btrieve reads below work on
            ' the copies in the temporary folder rather than on the originals.
            asrcFileNames = SwDirectory.DirectoryGetFiles(strSignalProjectFolder, "*.DAT")
            ' Only a Nothing result is treated as missing. An empty array skips the copy loop, and
            ' the later table opens then report their own errors.
            If asrcFileNames Is Nothing Then
                str = "Unable to find Project's .DAT files"
                GoTo proc_exit
            End If
            For Each srcFileName As String In asrcFileNames
                Dim destFileName As String = SwFile.FileSpecWithTrailingSlash(strTempImportFolder) & SwFile.FileSpecFileName(srcFileName)
                SwFile.FileCopy(srcFileName, destFileName, True)
                ' The read-only flag is cleared on each copy, because a read-only source file
                ' would otherwise produce a read-only copy.
                SwFile.FileSetReadOnly(destFileName, False)
            Next

            ' Open the Btrieve database.
            Dim b As BtrvOlePro
            ' Creating the BtrvOlePro object is the step that can fail when the Btrieve component
            ' is unavailable, so it is the only step here wrapped in Try.
            Try
                b = New BtrvOlePro
            Catch ex As Exception
                str = "Unable to connect access Btrieve database: " & ex.Message
                GoTo proc_exit
            End Try
            b.OpenMode = BTRV_OPENMODES.btrBoxedFields
            ' The dictionary is looked up in the temporary folder. The "*.DAT" pattern does not
            ' match FILE.DDF, so the dictionary has to be in that folder already.
            b.DatabaseName = SwFile.FileSpecWithTrailingSlash(strTempImportFolder) & "FILE.DDF"
            b.RecordsetType = BTRV_RECORSETTYPE.btrTable

            ' Open the project database.
            Dim db As New SwDbConnection(strSignalProjectMdbFileName)
            ' On failure Open returns Nothing and leaves its error text in str, which proc_exit
            ' then reports as Fatal.
            cmd = db.Open(str)
            If cmd Is Nothing Then
                GoTo proc_exit
            End If

            ' Copy the PROJECT table. 
            Dim nProjectKey As Integer
            ' nProjectKey is passed ByRef as the record counter, so after each call it holds the
            ' number of rows copied by that call and is overwritten by the next one.
            str = CopyBtrieveTableRecords(b, "PROJECT", cmd, "Project", New String() {
                                                                                      "ProjectName",
                                                                                      "ProjectID",
                                                                                      "ProjectLocation",
                                                                                      "ProjectContact",
                                                                                      "ProjectPhone",
                                                                                      "ProjectComment"}, _
                                                                                      nProjectKey, ml, Nothing)
            ' Each table clears its destination before copying, so stopping here leaves the tables
            ' already copied in their new state and the later tables as they were.
            If str <> String.Empty Then GoTo proc_exit

            ' Copy the SITE table. 
            str = CopyBtrieveTableRecords(b, "SITE", cmd, "Site", New String() {
                                                                                      "SiteName",
                                                                                      "SiteID",
                                                                                      "ProjectID",
                                                                                      "SiteLocation",
                                                                                      "SiteContact",
                                                                                      "SitePhone",
                                                                                      "SiteComments"}, _
                                                                                      nProjectKey, ml, Nothing)
            If str <> String.Empty Then GoTo proc_exit

            ' Copy the GATEWAY table. 
            str = CopyBtrieveTableRecords(b, "GATEWAY", cmd, "Gateway", New String() {
                                                                                      "GatewayName", _
                                                                                      "GatewayID", _
                                                                                      "SiteID", _
                                                                                      "GatewayLocation", _
                                                                                      "GatewayComments", _
                                                                                      "GatewayHardware", _
                                                                                      "GatewayPhone", _
                                                                                      "GatewayAccessID", _
                                                                                      "GatewayPassID", _
                                                                                      "*GatewayConnect", _
                                                                                      "+GatewayPort", _
                                                                                      "*GatewayBaud", _
                                                                                      "*GatewayParity", _
                                                                                      "+GatewayByteLen", _
                                                                                      "+GatewayStopBits", _
                                                                                      "*GatewayHandshake", _
                                                                                      "*GatewayDuplex", _
                                                                                      "+GatewayPollFrequency", _
                                                                                     "+GatewayReminderAfter"}, _
                                                                                      nProjectKey, ml, _
                                                                                      AddressOf GatewayTableCallback)
            ' GATEWAY is the only table with several "*" fields that need GatewayTableCallback,
            ' and "+" fields such as GatewayPort are stored as plain integers.
            If str <> String.Empty Then GoTo proc_exit

            ' Copy the PANEL table. 
            str = CopyBtrieveTableRecords(b, "PANEL", cmd, "Panel", New String() {
                                                                                      "PanelVerboseName", _
                                                                                      "PanelName", _
                                                                                      "PanelID", _
                                                                                      "SiteID", _
                                                                                      "GatewayID", _
                                                                                      "PanelLocation", _
                                                                                      "PanelAddress", _
                                                                                      "PanelAccessID", _
                                                                                      "PanelPassID", _
                                                                                      "*PanelAddressNet", _
                                                                                      "*PanelAddressGcm", _
                                                                                     "*PanelAddressLcm"}, _
                                                                                      nProjectKey, ml, _
                                                                                      AddressOf PanelTableCallback)
            ' All three "*PanelAddress..." fields are derived by PanelTableCallback from the same
            ' PanelAddress value, which is also copied as text.
            If str <> String.Empty Then GoTo proc_exit

            ' Copy the POINT table. 
            str = CopyBtrieveTableRecords(b, "POINT", cmd, "Point", New String() {
                                                                                      "PointDescriptor", _
                                                                                      "PointVerboseName", _
                                                                                      "PointPhysicalName", _
                                                                                      "SiteID", _
                                                                                      "GatewayID", _
                                                                                      "PanelID", _
                                                                                      "PointType", _
                                                                                      "PointAttribute", _
                                                                                      "PointEnglishUnits", _
                                                                                      "#PointPrecision", _
                                                                                      "PointDigitalOn", _
                                                                                      "PointDigitalOff", _
                                                                                      "PointHistory", _
                                                                                      "PointHelp", _
                                                                                      "PointEngTable"
                                                                                     }, _
                                                                                      nProjectKey, ml, Nothing)
            ' "#PointPrecision" is the one field in this list that is parsed from its string form,
            ' while the other POINT fields are copied as trimmed text.
            If str <> String.Empty Then GoTo proc_exit
            ' The flag is set only once all five tables have copied without error, so compaction
            ' below never runs on a partial import.
            bProjectWasImported = True

proc_exit:
            ' Every route into proc_exit passes here, so the destination connection is closed
            ' whenever it was opened, including when a copy failed.
            If Not cmd Is Nothing Then cmd.CloseConnection()

            ' Compact then database.
            If bProjectWasImported Then
                Dim nDstSize As Integer
                Dim nSrcSize As Integer
                ' Compact reports the sizes before and after through its two ByRef arguments and
                ' returns an error string that is empty on success.
                Dim strErrorMessage As String = cmd.Connection.Compact(nSrcSize, nDstSize)
                If strErrorMessage <> String.Empty Then
                    ml.AddMessage("Unable to compact Signal Project Database: " & strErrorMessage, SwMessageType.Error, 0, 0)
                Else
                    ml.AddMessage("Compacted Signal Project Database from " & nSrcSize & " to " & nDstSize, SwMessageType.Success, 0, 0)
                End If
            End If

            ' A non-empty str at this point is the error that stopped the import, and it is the
            ' only message given the Fatal type.
            If str <> String.Empty Then
                ml.AddMessage(str, SwMessageType.Fatal, 0, 0)
            End If
            Return ml
        End Function

        ''' <summary>
        ''' Imports the single DS_LIST.DAT table from the signal root folder into the DSLIST table,
        ''' using the same temporary-folder copy, Btrieve setup and message handling as
        ''' ImportProjectFromBtrieve.
        ''' </summary>
        Public Shared Function ImportDsListFromBtrieve(ByVal strSignalRootFolder As String, _
                                                  ByVal strTempImportFolder As String, _
                                                  ByVal strSignalProjectMdbFileName As String, Optional ByVal ml As SwMessageCollection = Nothing) _
                                                  As SwMessageCollection

            Dim str As String = String.Empty
            Dim cmd As SwDbCommand = Nothing
            Dim bProjectWasImported As Boolean = False

            If ml Is Nothing Then
                ml = New SwMessageCollection
            End If

            ' Copy the database into a temporary folder to import.
            Dim asrcFileNames As String()
            ' The pattern names one file, so at most that file is copied. The dictionary used
            ' below must still be present in the temporary folder.
            asrcFileNames = SwDirectory.DirectoryGetFiles(strSignalRootFolder, "DS_LIST.DAT")
            If asrcFileNames Is Nothing Then
                str = "Unable to find Project's DS_LIST.DAT file"
                GoTo proc_exit
            End If
            For Each srcFileName As String In asrcFileNames
                Dim destFileName As String = SwFile.FileSpecWithTrailingSlash(strTempImportFolder) & SwFile.FileSpecFileName(srcFileName)
                SwFile.FileCopy(srcFileName, destFileName, True)
                SwFile.FileSetReadOnly(destFileName, False)
            Next

            ' Open the Btrieve database.
            Dim b As BtrvOlePro
            Try
                b = New BtrvOlePro
            Catch ex As Exception
                str = "Unable to connect access Btrieve database: " & ex.Message
                GoTo proc_exit
            End Try
            b.OpenMode = BTRV_OPENMODES.btrBoxedFields
            b.DatabaseName = SwFile.FileSpecWithTrailingSlash(strTempImportFolder) & "FILE.DDF"
            b.RecordsetType = BTRV_RECORSETTYPE.btrTable

            ' Open the project database.
            Dim db As New SwDbConnection(strSignalProjectMdbFileName)
            cmd = db.Open(str)
            If cmd Is Nothing Then
                GoTo proc_exit
            End If

            ' Copy the DS_LIST.DAT table. 
            Dim nProjectKey As Integer
            ' The Btrieve table is opened by the name "DS_LIST.DAT", and only the FileName and
            ' Description columns are copied as trimmed text.
            str = CopyBtrieveTableRecords(b, "DS_LIST.DAT", cmd, "DSLIST", New String() {
                                                                                      "FileName",
                                                                                      "Description"}, _
                                                                                      nProjectKey, ml, Nothing)
            If str <> String.Empty Then GoTo proc_exit

            ' Because the flag stays False on success as well, the compaction block after
            ' proc_exit does not run for this import.
            bProjectWasImported = False

proc_exit:
            ' Closes the destination connection on every exit path once it has been opened.
            If Not cmd Is Nothing Then cmd.CloseConnection()

            ' Compact then database.
            If bProjectWasImported Then
                Dim nDstSize As Integer
                Dim nSrcSize As Integer
                Dim strErrorMessage As String = cmd.Connection.Compact(nSrcSize, nDstSize)
                If strErrorMessage <> String.Empty Then
                    ml.AddMessage("Unable to compact Signal Project Database: " & strErrorMessage, SwMessageType.Error, 0, 0)
                Else
                    ml.AddMessage("Compacted Signal Project Database from " & nSrcSize & " to " & nDstSize, SwMessageType.Success, 0, 0)
                End If
            End If

            ' Any error that ended the DS_LIST import is added as a Fatal message before the
            ' collection is returned.
            If str <> String.Empty Then
                ml.AddMessage(str, SwMessageType.Fatal, 0, 0)
            End If
            Return ml
        End Function

        ''' <summary>
        ''' Replaces the contents of strDestTableName with the records of the Btrieve table
        ''' strSourceTableName and returns an empty string on success or an error message. The same
        ''' BtrvOlePro object is reused for each table, so every path that opens a table closes it
        ''' before returning. strFieldNames fixes both the destination column order and each value's
        ''' conversion.
        ''' </summary>
        Private Shared Function CopyBtrieveTableRecords(ByVal b As BtrvOlePro, _
                                                        ByVal strSourceTableName As String, _
                                                        ByVal cmdDest As SwDbCommand, _
                                                        ByVal strDestTableName As String, _
                                                        ByVal strFieldNames() As String, _
                                                        ByRef intRecordCount As Integer, _
                                                        ByVal ml As SwMessageCollection, _
                                                        ByVal callback As CopyBtrieveTableRecordsCallback) As String

            ' Clear the destination table.
            Dim strSql As String
            Dim str As String = String.Empty
            ' Deleting all rows first means a repeated import replaces the table instead of adding
            ' duplicate rows.
            strSql = "DELETE FROM [" & strDestTableName & "]"
            cmdDest.ExecuteNonQuery(strSql, str)
            If str <> String.Empty Then
                Return Global.Aldenor.Types.SwString.StrSqlErrorMsg("Unable to clear table '" & strDestTableName & "'", str, strSql)
            End If

            ' Open the Source Btrieve table.
            Dim nError As Short
            ' RecordSource must be set before Open, because it chooses which table in the
            ' dictionary the shared Btrieve object reads.
            b.RecordSource = strSourceTableName
            nError = b.Open()
            If nError <> 0 Then
                ' Any non-zero Btrieve status counts as failure, and GetErrorString turns it into
                ' text for the message.
                Return "Unable to open table '" & strSourceTableName & "': " & b.GetErrorString(nError)
            End If

            ' Read each record in the Btrieve table and store the field values in the SQL database.
            Dim strSqlInsert As String
            ' The column list is built once per table, with the prefix removed. For example,
            ' "+GatewayPort" and "*GatewayBaud" become the columns GatewayPort and GatewayBaud,
            ' giving "INSERT INTO [Gateway] (GatewayName,...,GatewayPort,GatewayBaud,...) VALUES
            ' (".
            strSqlInsert = "INSERT INTO [" & strDestTableName & "] ("
            For i As Integer = 0 To strFieldNames.Length - 1
                If i > 0 Then strSqlInsert &= ","
                Dim strFieldName As String = strFieldNames(i)
                If strFieldName.StartsWith("+") OrElse strFieldName.StartsWith("*") OrElse strFieldName.StartsWith("#") Then strFieldName = strFieldName.Substring(1)
                strSqlInsert &= strFieldName
            Next
            strSqlInsert &= ") VALUES ("

            ' Read each Btrieve record and build an SQL insert command.
            intRecordCount = 0
            ' MoveFirst and MoveNext return 0 while a record is available. The loop stops at the
            ' first non-zero status, so an empty table inserts nothing and is reported as 0
            ' records copied.
            nError = b.MoveFirst()
            While nError = 0
                ' A new builder for each record starts from the shared INSERT prefix, so values
                ' from one record never carry over into the next.
                Dim sb As New Text.StringBuilder
                sb.Append(strSqlInsert)
                For i As Integer = 0 To strFieldNames.Length - 1
                    If i > 0 Then sb.Append(",")
                    Dim strFieldName As String = strFieldNames(i)

                    Dim strFinalFieldValue As String = String.Empty
                    ' The prefix picks the conversion: "+" uses CInt on the raw field, "*" calls
                    ' the table's callback, "#" parses the field's string form, and a name with no
                    ' prefix is stored as trimmed text.
                    If strFieldName.StartsWith("+") Then
                        ' Field value will be stored as its integer numeric value, without leading "+".
                        strFieldName = strFieldName.Substring(1)
                        ' CInt throws when the field cannot be converted to Integer, and nothing
                        ' here catches that exception, so it leaves the import function.
                        Dim nIntFieldValue As Integer = CInt(b.Field(strFieldName))
                        strFinalFieldValue = nIntFieldValue.ToString
                    ElseIf strFieldName.StartsWith("*") Then
                        strFieldName = strFieldName.Substring(1)
                        If callback Is Nothing Then
                            System.Diagnostics.Debugger.Break()
                        End If
                        ' The callback is given the name without its prefix and reads the field
                        ' itself from b, so it can also read other fields of the same record.
                        strFinalFieldValue = callback.Invoke(b, strFieldName)
                    ElseIf strFieldName.StartsWith("#") Then
                        ' Field value will be an INTEGER field numeric value, without leading "#".
                        ' Example: "#PointPrecision" we store just the numeric value.
                        strFieldName = strFieldName.Substring(1)
                        ' Unlike "+", the value is first converted to a string and parsed with
                        ' SwInteger.Parse, passing 0 and an empty string as its extra arguments.
                        Dim nIntFieldValue As Integer = Global.Aldenor.Types.SwInteger.Parse(CStr(b.Field(strFieldName)), 0, "")
                        strFinalFieldValue = nIntFieldValue.ToString
                    Else
                        ' Text values are trimmed and passed to SwString.StrSql with a limit
                        ' argument of 255 before they are added to the statement.
                        strFinalFieldValue = Global.Aldenor.Types.SwString.StrSql(CStr(b.Field(strFieldName)).Trim, 255)
                    End If
                    ' Every converted value is trimmed again, including callback results, before
                    ' it is joined with commas.
                    sb.Append(strFinalFieldValue.Trim)
                Next
                sb.Append(")")

                ' Add the Btrieve record to the destination table. 
                intRecordCount += 1
                cmdDest.ExecuteNonQuery(sb.ToString, str)
                If str <> String.Empty Then
                    str = Global.Aldenor.Types.SwString.StrSqlErrorMsg("Unable to insert record #" & intRecordCount.ToString, str, sb.ToString)
                    ' The Btrieve table is closed before the early return so the shared object can
                    ' open the next table in a later call.
                    b.Close()
                    Return str
                End If

                ' Read next record from the Btrieve file.
                nError = b.MoveNext
            End While

            ' ml is optional here. When it is present, each table that finishes adds a Success
            ' line with its record count.
            If Not ml Is Nothing Then
                ml.AddMessage("Copied " & intRecordCount & " records from " & strSourceTableName & " to " & strDestTableName, SwMessageType.Success, 0, 0)
            End If

            ' Close the Btrieve table.
            b.Close()

            ' str holds the result of the last successful insert, or the empty string set at the
            ' start when the table had no records, so this return reports success.
            Return str
        End Function

        ''' <summary>
        ''' Turns the numeric codes stored in the Btrieve gateway fields into the text values
        ''' written to the destination. An unknown code gives an empty value for the text fields,
        ''' and "0" for GatewayBaud.
        ''' </summary>
        Private Shared Function GatewayTableCallback(ByVal b As BtrvOlePro, ByVal strFieldName As String) As String
            Dim str As String = String.Empty
            Select Case strFieldName
                ' Connection codes: 1 maps to Modem and 2 to Direct.
                Case "GatewayConnect"
                    Dim i As Integer = CInt(b.Field(strFieldName))
                    Select Case i
                        Case 1 : str = "Modem"
                        Case 2 : str = "Direct"
                        Case Else
                            str = String.Empty
                    End Select
                Case "GatewayBaud"
                    Dim v As Integer = CInt(b.Field(strFieldName))
                    ' The baud rate returns its digits directly and so skips the StrSql call at
                    ' the end; for example, code 6 returns "9600" and code 9 returns "0".
                    Select Case v
                        Case 1 : Return "300"
                        Case 2 : Return "600"
                        Case 3 : Return "1200"
                        Case 4 : Return "2400"
                        Case 5 : Return "4800"
                        Case 6 : Return "9600"
                        Case 7 : Return "19200"
                        Case 8 : Return "38400"
                        Case Else : Return "0"
                    End Select
                Case "GatewayParity"
                    Dim i As Integer = CInt(b.Field(strFieldName))
                    ' Parity codes: 1 maps to None, 2 to Even and 3 to Odd.
                    Select Case i
                        Case 1 : str = "None"
                        Case 2 : str = "Even"
                        Case 3 : str = "Odd"
                        Case Else
                            str = String.Empty
                    End Select
                Case "GatewayHandshake"
                    Dim i As Integer = CInt(b.Field(strFieldName))
                    ' Handshake codes: 1 maps to None, 2 to RTS/CTS and 3 to XON/XOFF.
                    Select Case i
                        Case 1 : str = "None"
                        Case 2 : str = "RTS/CTS"
                        Case 3 : str = "XON/XOFF"
                        Case Else
                            str = String.Empty
                    End Select
                Case "GatewayDuplex"
                    Dim i As Integer = CInt(b.Field(strFieldName))
                    ' Duplex codes: 1 maps to Half and 2 to Full.
                    Select Case i
                        Case 1 : str = "Half"
                        Case 2 : str = "Full"
                        Case Else
                            str = String.Empty
                    End Select
                Case Else
                    ' A field name not handled above stops in the debugger when one is attached,
                    ' and otherwise falls through with an empty value.
                    System.Diagnostics.Debugger.Break()
            End Select
            ' Every result except the baud rate is trimmed and formatted through SwString.StrSql,
            ' so an unmapped code becomes an empty value rather than an omitted column.
            Return Global.Aldenor.Types.SwString.StrSql(str.Trim)
        End Function


        ''' <summary>
        ''' Splits the PanelAddress text of the current record into the part requested by
        ''' strFieldName. The address is read and split again on each of the three calls made for a
        ''' record.
        ''' </summary>
        Private Shared Function PanelTableCallback(ByVal b As BtrvOlePro, ByVal strFieldName As String) As String
            ' The address string will be like "128:128:128".
            ' Extract the three parts into Net, Gcm and Lcm values.
            Dim str As String = String.Empty
            ' The other panel field names are ignored here, because all three derived values come
            ' from PanelAddress.
            Dim strAddress As String = CStr(b.Field("PanelAddress"))
            Dim astrParts As String() = Nothing
            ' Semicolons are accepted as separators by turning them into colons first; for
            ' example, "128;12:7" becomes "128:12:7".
            strAddress = strAddress.Replace(";", ":")
            ' An address without any separator yields an empty string for all three parts, even
            ' when it holds a single number.
            If InStr(strAddress, ":") > 0 Then
                astrParts = strAddress.Split(":"c)
            Else
                str = String.Empty
            End If
            ' Each part is taken only when the split produced enough pieces. "5:9" gives Net "5",
            ' Gcm "9" and an empty Lcm, and "128:12:7" gives Gcm "12".
            If Not astrParts Is Nothing Then
                Select Case strFieldName
                    Case "PanelAddressNet"
                        If astrParts.Length >= 1 Then str = astrParts(0)
                    Case "PanelAddressGcm"
                        If astrParts.Length >= 2 Then str = astrParts(1)
                    Case "PanelAddressLcm"
                        If astrParts.Length >= 3 Then str = astrParts(2)
                End Select
            End If
            ' The chosen part is trimmed, so an address written as "1 : 2 : 3" still gives "2" for
            ' the Gcm part, and then formatted with SwString.StrSql like the other callback
            ' values.
            Return Global.Aldenor.Types.SwString.StrSql(str.Trim)
        End Function


#End Region

    End Class
End Namespace
