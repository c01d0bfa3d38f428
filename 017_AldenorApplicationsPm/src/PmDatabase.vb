' Provides Shared database helpers, grouped into nested classes, for customer accounts, customer
' orders and their files, queued drone tasks, drone process records and login users. Each method
' builds its SQL by concatenating its arguments into a string. It runs that SQL either on a
' connection from PmUtilities.GetDatabaseConnection or on an SwDbCommand the caller already
' opened, and most methods report problems through an error string in which empty means success.
' Drone task rows carry the order file number, order number and sub file number in
' TaskParamInteger1 to 3, and the posting and lookup methods all depend on that layout. Drone
' process start and shutdown stamps decide which processes the active-count methods include, and
' user creation and update change the ASP.NET Membership record first and the CustomerUsers row
' second.
Imports Aldenor.Data
Imports Aldenor.Types
Imports System.Web.Security
Imports Aldenor.Security
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.PmToBeMoved.PmConstants

''' <summary>
''' Holds no state; it only groups the nested helper classes, whose functions are all Shared and are
''' called through the nested class name.
''' </summary>
Public Class PmDatabase

    ''' <summary>
    ''' Plain holder with public fields for counts of ready, warning, error and processing files
    ''' plus a TimeRemaining span; it carries no logic of its own.
    ''' </summary>
    Public Class OrderFileStatistics
        Public ReadyFileCount As Integer
        Public WarningFileCount As Integer
        Public ErrorFileCount As Integer
        Public ProcessingFileCount As Integer
        Public TimeRemaining As TimeSpan
    End Class

#Region " Customer Accounts "
    Public class CustomerAccounts
        ''' <summary>
        ''' Returns the FullNameFirstNameFirst values of the account's users whose IsAccountManager
        ''' flag is 1, sorted by LastName even though only the full name is returned. No matching
        ''' users and a failed query both give an empty list rather than Nothing, and the error text
        ''' is not passed back.
        ''' </summary>
        Public Shared Function GetAccountManagerFullNames(ByVal intCustomerAccountNumber As Integer) As List(Of String)
            Dim lstUsers As New List(Of String)
            Dim strError As String
            Dim strSql As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()

            strSql = "SELECT FullNameFirstNameFirst FROM qryCustomerUsersWithAccounts" & _
                     " WHERE CustomerAccountNumber = " & intCustomerAccountNumber.ToString & _
                     " AND IsAccountManager = 1 " & _
                     " ORDER BY LastName"
            Dim datUsers As DataTable = dbConn.ExecuteDataTable(strSql, "Users", strError)
            If datUsers IsNot Nothing Then
                For Each datUser As DataRow In datUsers.Rows
                    lstUsers.Add(SwDataRow.GetStringValue(datUser, "FullNameFirstNameFirst", "", ""))
                Next
            End If

            Return lstUsers
        End Function
        ''' <summary>
        ''' Builds one semicolon-separated string of the Email values of the account's managers,
        ''' plus the user numbered intOtherUserToAdd whether or not that user is a manager, sorted
        ''' by Email. With the default 0 the OR branch adds nobody unless a customer user numbered 0
        ''' belongs to the account. A failed query or no match returns an empty string.
        ''' </summary>
        Public Shared Function GetAccountManagerEmails(ByVal intCustomerAccountNumber As Integer, Optional ByVal intOtherUserToAdd As Integer = 0) As String
            Dim lstEmails As New List(Of String)
            Dim strError As String
            Dim strSql As String
            Dim strEmails As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()

            strSql = "SELECT Email FROM qryCustomerUsersWithAccounts" & _
                     " WHERE CustomerAccountNumber = " & intCustomerAccountNumber.ToString & _
                     " AND (IsAccountManager = 1 OR CustomerUserNumber = " & intOtherUserToAdd.ToString & ")" & _
                     " ORDER BY Email"
            Dim datEmails As DataTable = dbConn.ExecuteDataTable(strSql, "Users", strError)
            strEmails = String.Empty
            If datEmails IsNot Nothing Then
                For Each datEmail As DataRow In datEmails.Rows
                    ' The separator goes before every address except the first, so rows first and
                    ' second give "first; second" with no trailing separator.
                    If strEmails.Length > 0 Then strEmails += "; "
                    strEmails += SwDataRow.GetStringValue(datEmail, "Email", "", "")
                Next
            End If

            Return strEmails
        End Function
        ''' <summary>
        ''' Same shape as GetAccountManagerFullNames but filtered on IsAllowedToOrder = 1, so a user
        ''' who is both a manager and allowed to order appears in both lists.
        ''' </summary>
        Public Shared Function GetAccountAllowedToOrderFullNames(ByVal intCustomerAccountNumber As Integer) As List(Of String)
            Dim lstUsers As New List(Of String)
            Dim strError As String
            Dim strSql As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()

            strSql = "SELECT FullNameFirstNameFirst FROM qryCustomerUsersWithAccounts" & _
                     " WHERE CustomerAccountNumber = " & intCustomerAccountNumber.ToString & _
                     " AND IsAllowedToOrder = 1 " & _
                     " ORDER BY LastName"
            Dim datUsers As DataTable = dbConn.ExecuteDataTable(strSql, "Users", strError)
            If datUsers IsNot Nothing Then
                For Each datUser As DataRow In datUsers.Rows
                    lstUsers.Add(SwDataRow.GetStringValue(datUser, "FullNameFirstNameFirst", "", ""))
                Next
            End If

            Return lstUsers
        End Function
        ''' <summary>
        ''' Reads the CreditLimit column of the account row as a Double; the error text stays in a
        ''' local variable, so the caller only sees the value ExecuteScalarDouble returns.
        ''' </summary>
        Public Shared Function GetAccountCreditLimit(ByVal intCustomerAccountNumber As Integer) As Double
            Dim strError As String = String.Empty
            Dim strSql = "SELECT CreditLimit FROM CustomerAccounts" & _
                         " WHERE CustomerAccountNumber = " & intCustomerAccountNumber.ToString
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            Return dbConn.ExecuteScalarDouble(strSql, strError, 0)
        End Function
        ''' <summary>
        ''' Totals TotalCost across the account's orders in qryCustomerOrdersEx whose OrderStatus is
        ''' 2 or 5; orders in any other status do not count toward the balance.
        ''' </summary>
        Public Shared Function GetOutstandingBalance(ByVal intCustomerAccountNumber As Integer) As Double
            Dim strError As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            Dim strSql As String
            ' Grouping by CustomerAccountNumber while filtering on a single account yields at most
            ' one row, which is why ExecuteDataRow is enough here.
            strSql = "SELECT CustomerAccountNumber, SUM(TotalCost) AS OutstandingBalance " & _
                     "FROM qryCustomerOrdersEx " & _
                     "WHERE (OrderStatus = 2" & _
                     " OR OrderStatus = 5) " & _
                     "AND CustomerAccountNumber = " & intCustomerAccountNumber.ToString & " " & _
                     "GROUP BY CustomerAccountNumber"
            Dim datBalance As DataRow = dbConn.ExecuteDataRow(strSql, "Balance", strError)
            If datBalance IsNot Nothing Then
                Return SwDataRow.GetDoubleValue(datBalance, "OutstandingBalance", 0, 0)
            End If

            ' -1 comes back whenever no row is returned, which is what an account with no orders
            ' in status 2 or 5 produces, so a result of -1 has to be checked before it is used as
            ' an amount.
            Return -1
        End Function
        ''' <summary>
        ''' Deletes the account row and returns an empty string only when the delete ran without
        ''' error and touched exactly one row; this statement touches no other table.
        ''' </summary>
        Public Shared Function DeleteAccount(ByVal intCustomerAccountNumber As Integer) As String
            Dim strError As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()

            Dim strSql As String = "DELETE FROM CustomerAccounts " & _
                                   "WHERE CustomerAccountNumber = " & intCustomerAccountNumber.ToString
            Dim intCount As Integer = dbConn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
            ElseIf intCount <> 1 Then
                ' A row count other than one becomes an error, so deleting an account number that
                ' does not exist returns "Unable to Delete Customer Account: Records Affected =
                ' 0".
                strError = "Unable to Delete Customer Account: Records Affected = " & intCount.ToString
            Else

            End If

            Return strError
        End Function
    End Class
#End Region

#Region " Customer Orders "
    Public Class CustomerOrders
        ''' <summary>
        ''' Reads the OrderStatus value for the order and returns it as the CustomerOrderStatus
        ''' enum. Any error text is kept local, so a failed read shows up only as whatever integer
        ''' ExecuteScalarInteger returned, 0 being the value passed as its last argument.
        ''' </summary>
        Public Shared Function GetOrderStatus(ByVal intCustomerOrderNumber As Integer) As PmConstants.CustomerOrderStatus
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "SELECT OrderStatus FROM CustomerOrders" & _
                     " WHERE CustomerOrderNumber = " & intCustomerOrderNumber.ToString
            ' The integer is assigned straight into the enum type, so a stored status with no
            ' matching enum member still comes back as that raw number.
            Dim intOrderStatus As PmConstants.CustomerOrderStatus = dbConn.ExecuteScalarInteger(strSql, strError, 0)
            If strError <> String.Empty Then
            Else

            End If
            Return intOrderStatus
        End Function
        ''' <summary>
        ''' Stores the given customer user number in the order's EmailUserWhenAnalysisComplete
        ''' column and returns the error text, empty on success. An order number that matches no row
        ''' also returns empty, because the affected count is not checked.
        ''' </summary>
        Public Shared Function UpdateEmailWhenAnalysisComplete(ByVal intCustomerOrderNumber As Integer, ByVal intCustomerUserNumber As Integer) As String
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "UPDATE CustomerOrders" & _
                     " SET EmailUserWhenAnalysisComplete = " & intCustomerUserNumber.ToString & _
                     " WHERE CustomerOrderNumber = " & intCustomerOrderNumber.ToString
            Dim intRecordsAffected As Integer = dbConn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
            Else

            End If
            Return strError
        End Function
        ''' <summary>
        ''' Removes every CustomerOrderFiles row for the order in one statement and returns the
        ''' error text, empty on success.
        ''' </summary>
        Public Shared Function DeleteCustomerOrderFiles(ByVal intCustomerOrderNumber As Integer, Optional ByVal ml As SwMessageCollection = Nothing) As String
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "DELETE FROM CustomerOrderFiles" & _
                     " WHERE CustomerOrderNumber = " & intCustomerOrderNumber.ToString
            Dim intRecordsDeleted As Integer = dbConn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
            Else
                ' Only on success, and only when a message collection was passed, an Information
                ' message reports how many rows went, for example "Deleted 3 records for Order #
                ' 42".
                If Not ml Is Nothing Then
                    ml.AddMessage("Deleted " & intRecordsDeleted.ToString & " records for Order # " & intCustomerOrderNumber.ToString, SwMessageType.Information, 0, 0)
                End If
            End If

            Return strError
        End Function
        ''' <summary>
        ''' Deletes an order in two steps, its file rows first and then the order row. It reuses
        ''' DeleteCustomerOrderFiles so both steps report into the same optional message collection.
        ''' </summary>
        Public Shared Function DeleteCustomerOrder(ByVal intCustomerOrderNumber As Integer, Optional ByVal ml As SwMessageCollection = Nothing) As String
            Dim strSql As String
            Dim strError As String = String.Empty

            'Delete All Files
            strError = DeleteCustomerOrderFiles(intCustomerOrderNumber, ml)

            ' Any error from the file delete stops here, so the order row is left in place
            ' whenever its files could not be removed.
            If strError <> String.Empty Then
            Else
                Dim dbConn = PmUtilities.GetDatabaseConnection()
                strSql = "DELETE FROM CustomerOrders" & _
                         " WHERE CustomerOrderNumber = " & intCustomerOrderNumber.ToString
                Dim intRecordsDeleted As Integer = dbConn.ExecuteNonQuery(strSql, strError)
                ' A failed order delete jumps past the success message; an order with no files
                ' still succeeds, since deleting zero file rows is not an error.
                If strError <> String.Empty Then GoTo LABEL_EXIT
                If Not ml Is Nothing Then
                    ml.AddMessage("Deleted Order # " & intCustomerOrderNumber.ToString, SwMessageType.Information, 0, 0)
                End If
            End If

LABEL_EXIT:
            Return strError
        End Function
    End Class
#End Region

#Region " Customer Order Files "
    Public Class CustomerOrderFiles
        ''' <summary>
        ''' Returns a name not yet used as a FileSystemName within the order, appending " (n)" when
        ''' needed. intCustomerOrderFileNumberToIgnore lets a file being renamed skip its own row,
        ''' so keeping its current name does not count as a clash; with the default 0 only a file
        ''' numbered 0 would be skipped.
        ''' </summary>
        Public Shared Function GetUniqueSystemName(ByVal strSystemName As String, _
                                                   ByVal intCustomerOrderNumber As Integer, _
                                                   Optional ByVal intCustomerOrderFileNumberToIgnore As Integer = 0) As String
            Dim strError As String = String.Empty
            ' Matches the exact name and any name of the form "name (…)" through the LIKE pattern;
            ' ORDER BY puts the bare name before its numbered variants because it is a prefix of
            ' them.
            Dim strSql = "SELECT DISTINCT FileSystemName FROM CustomerOrderFiles " & _
                         "WHERE CustomerOrderNumber = " & intCustomerOrderNumber.ToString & " " & _
                         "AND (CustomerOrderFileNumber <> " & intCustomerOrderFileNumberToIgnore.ToString & ") " & _
                         "AND (FileSystemName = " & SwString.StrSql(strSystemName) & " " & _
                         "  OR FileSystemName LIKE " & SwString.StrSql(strSystemName & " (%)") & ") " & _
                         "ORDER BY FileSystemName"
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            Dim datFileNames As DataTable = dbConn.ExecuteDataTable(strSql, "SystemNames", strError)
            ' The plain name is returned unchanged when the query fails, finds nothing, or its
            ' first row is not the bare name; so if only "Report (2)" exists, "Report" is still
            ' free and is returned.
            If datFileNames Is Nothing Then
                Return strSystemName
            ElseIf datFileNames.Rows.Count = 0 Then
                Return strSystemName
            ElseIf CStr(datFileNames.Rows(0).Item(0)).ToLower() <> strSystemName.ToLower() Then
                Return strSystemName
            End If

            'Find the last file
            Dim intFileNum As Integer
            Dim intLastFileNum As Integer = 0
            Dim strFileNumInString As String
            Dim strFileName As String
            ' Takes the highest number among the matches rather than counting them, so gaps do not
            ' matter: rows "Report", "Report (1)" and "Report (3)" give 3 and the result "Report
            ' (4)". Text sorting puts "Report (10)" before "Report (3)", which Math.Max handles
            ' because it compares the parsed numbers.
            For Each datFileName As DataRow In datFileNames.Rows
                strFileName = CStr(datFileName(0))
                ' Mid is 1-based, so starting at length + 3 skips the base name, the space and the
                ' opening parenthesis. For base "Report" (6 characters) and row "Report (3)",
                ' position 9 yields "3)", and the next line keeps all but its last character,
                ' leaving "3".
                strFileNumInString = Mid(strFileName, strSystemName.Length + 3)
                strFileNumInString = SwString.StrLeft(strFileNumInString, strFileNumInString.Length - 1)
                intFileNum = SwInteger.Parse(strFileNumInString, 0, "")
                intLastFileNum = Math.Max(intFileNum, intLastFileNum)
            Next
            ' The new suffix is one past the highest number found, written with a space and
            ' parentheses to match the LIKE pattern above.
            Return strSystemName & " " & "(" & (intLastFileNum + 1).ToString & ")"
        End Function
    End Class
#End Region

#Region " Drone Tasks "
    Public class DroneTasks
        ''' <summary>
        ''' Convenience overload that opens its own connection, posts the task through the
        ''' SwDbCommand overload and closes the connection again. If Open fails, nothing is posted,
        ''' 0 is returned and strError holds whatever Open reported.
        ''' </summary>
        Public Shared Function PostDroneTaskToProcessFile(ByVal intCustomerOrderNumber As Integer, _
                                                          ByVal intCustomerOrderFileNumber As Integer, _
                                                          ByVal intCustomerOrderSubFileNumber As Integer, _
                                                          ByVal intIgnoreUntilTask As Integer, _
                                                          ByRef strError As String) As Integer
            Dim intNewTaskID As Integer
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            Dim swCmd = dbConn.Open(strError)
            If swCmd IsNot Nothing Then
                intNewTaskID = PostDroneTaskToProcessFile(swCmd, intCustomerOrderNumber, intCustomerOrderFileNumber, intCustomerOrderSubFileNumber, intIgnoreUntilTask, strError)
                dbConn.Close()
            End If
            Return intNewTaskID
        End Function
        ''' <summary>
        ''' Queues a drone task with TaskName 201 for one order file, or one of its sub files when
        ''' intCustomerOrderSubFileNumber is non-zero, and stores intIgnoreUntilTask in
        ''' IgnoreTaskUntilTask unchanged. It returns 0 when the insert or the ID lookup fails; if
        ''' only the later file update fails, the new TaskID comes back together with a non-empty
        ''' strError. Everything runs on the caller's command, so the caller decides when the
        ''' connection closes.
        ''' </summary>
        Public Shared Function PostDroneTaskToProcessFile(ByVal swCmd As SwDbCommand, _
                                                          ByVal intCustomerOrderNumber As Integer, _
                                                          ByVal intCustomerOrderFileNumber As Integer, _
                                                          ByVal intCustomerOrderSubFileNumber As Integer, _
                                                          ByVal intIgnoreUntilTask As Integer, _
                                                          ByRef strError As String) As Integer
            Dim strSql As String
            Dim intNewTaskID As Integer

            strError = String.Empty
            ' No separators are written between the values here, so StrSqlParam supplies them, and
            ' its last Boolean is True only on the final value. File number, order number and sub
            ' file number go into TaskParamInteger1, 2 and 3, the layout that
            ' GetDroneTasksProcessSubFiles and GetDroneTasksProcessSubFile query on.
            strSql = "INSERT INTO DroneTasks (DatePosted, TaskCycleType, TaskStatus, TaskName, IgnoreTaskUntilTask, TaskParamInteger1, TaskParamInteger2, TaskParamInteger3) VALUES (" & _
                SwString.StrSqlParam(Now(), False, False) & _
                SwString.StrSqlParam(2, False) & _
                SwString.StrSqlParam(1, False) & _
                SwString.StrSqlParam(201, False) & _
                SwString.StrSqlParam(intIgnoreUntilTask, False) & _
                SwString.StrSqlParam(intCustomerOrderFileNumber, False) & _
                SwString.StrSqlParam(intCustomerOrderNumber, False) & _
                SwString.StrSqlParam(intCustomerOrderSubFileNumber, True) & _
                ")"
            swCmd.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
                strError = SwString.StrSqlErrorMsg("Unable to post ProcessSourceFile Drone Task", strError, strSql)
            Else
                ' The insert does not return its key, so the new row is found again by its task
                ' name and three parameters. Max picks the latest when the same file was posted
                ' before, which relies on TaskID growing with each insert.
                strSql = "SELECT Max(TaskID) As NewTaskID FROM DroneTasks" & _
                    " WHERE TaskName = 201" & _
                    " AND TaskParamInteger1 = " & intCustomerOrderFileNumber.ToString & _
                    " AND TaskParamInteger2 = " & intCustomerOrderNumber.ToString & _
                    " AND TaskParamInteger3 = " & intCustomerOrderSubFileNumber.ToString
                intNewTaskID = swCmd.ExecuteScalarInteger(strSql, strError, 0)
                ' A zero ID means the lookup failed or found nothing, and is reported as an error
                ' with the lookup SQL attached.
                If intNewTaskID = 0 Then
                    strError = SwString.StrSqlErrorMsg("Unable to get New Drone Task ID", strError, strSql)
                ElseIf intCustomerOrderSubFileNumber = 0 Then
                    ' Only a whole-file task, sub file number 0, is linked back by setting the
                    ' file row's ProcessDroneTaskID to the new task. The join condition on
                    ' TaskParamInteger1 holds for the row just inserted, since that column
                    ' received this same file number. Sub file tasks leave CustomerOrderFiles
                    ' unchanged.
                    strSql = "UPDATE CustomerOrderFiles" & _
                        " SET CustomerOrderFiles.ProcessDroneTaskID = DroneTasks.TaskID" & _
                        " FROM CustomerOrderFiles" & _
                        " LEFT OUTER JOIN DroneTasks ON CustomerOrderFiles.CustomerOrderFileNumber = DroneTasks.TaskParamInteger1" & _
                        " AND DroneTasks.TaskID = " & intNewTaskID.ToString & _
                        " WHERE CustomerOrderFileNumber = " & intCustomerOrderFileNumber.ToString
                    swCmd.ExecuteNonQuery(strSql, strError)
                    If strError <> String.Empty Then
                        strError = SwString.StrSqlErrorMsg("Unable to update CustomerOrderFiles.ProcessDroneTaskID", strError, strSql)
                    Else

                    End If
                Else

                End If
            End If
            Return intNewTaskID
        End Function
        ''' <summary>
        ''' Queues one drone task with TaskName 103 and TaskCycleType 1 whose only parameter,
        ''' TaskParamInteger1, is the order number, and returns the error text, empty on success. It
        ''' uses the caller's command and does not read back the new TaskID.
        ''' </summary>
        Public Shared Function PostDroneTaskToCompleteOrder(ByVal swCmd As SwDbCommand, ByVal intCustomerOrderNumber As Integer) As String
            Dim strSql As String
            Dim strError As String = String.Empty
            strSql = "INSERT INTO DroneTasks (DatePosted, TaskCycleType, TaskStatus, TaskName, TaskParamInteger1) VALUES (" & _
                SwString.StrSqlParam(Now(), False, False) & _
                SwString.StrSqlParam(1, False) & _
                SwString.StrSqlParam(1, False) & _
                SwString.StrSqlParam(103, False) & _
                SwString.StrSqlParam(intCustomerOrderNumber, True) & _
                ")"
            swCmd.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
                strError = SwString.StrSqlErrorMsg("Unable to post CompleteOrder Drone Task", strError, strSql)
            Else

            End If
            Return strError
        End Function
        ''' <summary>
        ''' Returns every DroneTasks row with the given TaskName, narrowed by each parameter column
        ''' whose argument is not the sentinel "_NA"; for example, passing only strParamInt1 = "17"
        ''' filters on TaskParamInteger1 alone. Values arrive as strings and are quoted by
        ''' SwString.StrSql before being compared with the parameter columns.
        ''' </summary>
        Public Shared Function GetDroneTasks(ByRef strError As String, _
                                             ByVal strTaskName As String, _
                                             Optional ByVal strParamInt1 As String = "_NA", _
                                             Optional ByVal strParamInt2 As String = "_NA", _
                                             Optional ByVal strParamInt3 As String = "_NA") As DataTable
            Dim strSql As String
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "SELECT * FROM DroneTasks" & _
                     " WHERE TaskName = " & SwString.StrSql(strTaskName)
            If strParamInt1 <> "_NA" Then strSql += " AND TaskParamInteger1 = " & SwString.StrSql(strParamInt1)
            If strParamInt2 <> "_NA" Then strSql += " AND TaskParamInteger2 = " & SwString.StrSql(strParamInt2)
            If strParamInt3 <> "_NA" Then strSql += " AND TaskParamInteger3 = " & SwString.StrSql(strParamInt3)
            Dim datTask As DataTable = dbConn.ExecuteDataTable(strSql, "DroneTasks", strError)
            ' Nothing from ExecuteDataTable is taken as a database failure, and strError is
            ' rewritten with the SQL attached; an empty table is a normal result with strError
            ' left as the call set it.
            If datTask Is Nothing Then
                'we had a database error
                strError = SwString.StrSqlErrorMsg("Unable to get Drone Tasks", strError, strSql)
            End If
            Return datTask
        End Function
        ''' <summary>
        ''' Lists the TaskName 201 rows for one order file that belong to sub files, those with
        ''' TaskParamInteger3 above 0, in sub file order; the whole-file task, stored with 0 there,
        ''' is left out.
        ''' </summary>
        Public Shared Function GetDroneTasksProcessSubFiles(ByRef strError As String, ByVal intCustomerFileNumber As Integer) As DataTable
            Dim strSql As String
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "SELECT * FROM DroneTasks" & _
                     " WHERE TaskName = 201" & _
                     " AND TaskParamInteger1 = " & intCustomerFileNumber.ToString & _
                     " AND TaskParamInteger3 > 0 " & _
                     " ORDER BY TaskParamInteger3"
            Dim datTasks As DataTable = dbConn.ExecuteDataTable(strSql, "DroneTasks", strError)
            If datTasks Is Nothing Then
                strError = SwString.StrSqlErrorMsg("Unable to get Drone Tasks", strError, strSql)
            End If
            Return datTasks
        End Function
        ''' <summary>
        ''' Fetches the TaskName 201 row for one file and sub file number; passing 0 as the sub file
        ''' number selects the whole-file task. Whenever ExecuteDataRow returns Nothing, strError is
        ''' replaced by a message that includes the SQL.
        ''' </summary>
        Public Shared Function GetDroneTasksProcessSubFile(ByRef strError As String, ByVal intCustomerFileNumber As Integer, ByVal intCustomerSubFileNumber As Integer) As DataRow
            Dim strSql As String
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "SELECT * FROM DroneTasks" & _
                     " WHERE TaskName = 201" & _
                     " AND TaskParamInteger1 = " & intCustomerFileNumber.ToString & _
                     " AND TaskParamInteger3 = " & intCustomerSubFileNumber.ToString
            Dim datTask As DataRow = dbConn.ExecuteDataRow(strSql, "DroneTask", strError)
            If datTask Is Nothing Then
                strError = SwString.StrSqlErrorMsg("Unable to get Drone Task", strError, strSql)
            End If
            Return datTask
        End Function
    End Class
#End Region

#Region " Drone Processes "
    Public class DroneProcesses
        ''' <summary>
        ''' Maps a station name and a local process number to the DroneGlobalProcessID of their
        ''' DroneProcesses row, creating the row on first use, so each station and process pair
        ''' resolves to one global ID that the posting calls below key on.
        ''' </summary>
        Public Shared Function GetDroneGlobalProcessID(ByVal strStationName As String, ByVal intProcessID As Integer, ByRef strError As String) As Integer
            Dim strSql As String
            Dim strSqlAdd As String
            strError = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()

            strSql = "SELECT DroneGlobalProcessID FROM DroneProcesses" & _
                     " WHERE DroneStationName = " & SwString.StrSql(strStationName) & _
                     " AND DroneProcessID = " & intProcessID.ToString
            Dim intGlobalProcessID As Integer = dbConn.ExecuteScalarInteger(strSql, strError, 0)
            ' A non-zero ID means the row exists. A zero from a missing row or from a failed
            ' lookup both fall through to the insert, which overwrites strError.
            If intGlobalProcessID <> 0 Then Return intGlobalProcessID

            'Need to add process
            strSqlAdd = "INSERT INTO DroneProcesses (DroneStationName, DroneProcessID) VALUES (" & _
                SwString.StrSqlParam(strStationName, False) & _
                SwString.StrSqlParam(intProcessID, True) & _
                ")"
            dbConn.ExecuteNonQuery(strSqlAdd, strError)
            If strError <> String.Empty Then
                strError = SwString.StrSqlErrorMsg("Unable to Add Drone Process", strError, strSqlAdd)
            Else
                ' After a successful insert the original SELECT is repeated; if it still yields 0,
                ' that 0 is returned with whatever strError the repeated lookup set.
                intGlobalProcessID = dbConn.ExecuteScalarInteger(strSql, strError, 0)
            End If
            Return intGlobalProcessID
        End Function
        ''' <summary>
        ''' Counts processes whose DroneCycleType is 1 or 255 and whose DateLastStarted is later
        ''' than DateLastShutdown, the state that PostDroneProcessStarted creates and
        ''' PostDroneProcessShutdown ends. The result is never below 1, because zero matching rows
        ''' and a failed query both return 1.
        ''' </summary>
        Public Shared Function GetActiveShortCycleDroneCount(ByVal swCmd As SwDbCommand) As Integer
            Dim strError As String = String.Empty
            Dim strSql = "SELECT DroneGlobalProcessID, DroneCycleType" & _
                         " FROM DroneProcesses" & _
                         " WHERE (DroneCycleType = 1" & _
                         " OR DroneCycleType = 255)" & _
                         " AND (DateLastStarted > DateLastShutdown)"
            Dim datDrones = swCmd.ExecuteDataTable(strSql, "Processes", strError)
            If datDrones IsNot Nothing Then
                Return Math.Max(datDrones.Rows.Count, 1)
            End If

            Return 1
        End Function
        ''' <summary>
        ''' Same as GetActiveShortCycleDroneCount but for DroneCycleType 2 or 255, so a running
        ''' process of type 255 is counted by both methods.
        ''' </summary>
        Public Shared Function GetActiveLongCycleDroneCount(ByVal swCmd As SwDbCommand) As Integer
            Dim strError As String = String.Empty
            Dim strSql = "SELECT DroneGlobalProcessID, DroneCycleType" & _
                         " FROM DroneProcesses" & _
                         " WHERE (DroneCycleType = 2" & _
                         " OR DroneCycleType = 255)" & _
                         " AND (DateLastStarted > DateLastShutdown)"
            Dim datDrones = swCmd.ExecuteDataTable(strSql, "Processes", strError)
            If datDrones IsNot Nothing Then
                Return Math.Max(datDrones.Rows.Count, 1)
            End If

            Return 1
        End Function
        ''' <summary>
        ''' Marks a process as running by storing its cycle type and stamping DateLastStarted and
        ''' DateLastAck with the current time. From then until the next PostDroneProcessShutdown,
        ''' DateLastStarted is the later date, which puts the process into the active counts.
        ''' </summary>
        Public Shared Function PostDroneProcessStarted(ByVal intGlobalProcessID As Integer, _
                                                       ByVal intCycleType As PmConstants.DroneCycleType) As String
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            ' No commas are written between the assignments here, so this relies on StrSqlParam
            ' for the separators, with True marking the last assignment.
            strSql = "UPDATE DroneProcesses SET" & _
                     " DroneCycleType = " & SwString.StrSqlParam(intCycleType, False) & _
                     "DateLastStarted = " & SwString.StrSqlParam(Now(), False, False) & _
                     "DateLastAck = " & SwString.StrSqlParam(Now(), False, True) & _
                     "WHERE DroneGlobalProcessID = " & intGlobalProcessID.ToString
            dbConn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
            Else

            End If

            If strError <> String.Empty Then
                ' On failure the message passed to StrSqlErrorMsg already contains the database
                ' error, and the SQL goes in as the second argument.
                strError = SwString.StrSqlErrorMsg("Unable to Post Drone Process Started: " & strError, strSql, "")
            End If
            Return strError
        End Function
        ''' <summary>
        ''' Stamps DateLastShutdown and DateLastAck with the current time; once DateLastShutdown is
        ''' the later date, the process drops out of both active counts until it is started again.
        ''' </summary>
        Public Shared Function PostDroneProcessShutdown(ByVal intGlobalProcessID As Integer) As String
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "UPDATE DroneProcesses SET" & _
                     " DateLastShutdown = " & SwString.StrSqlParam(Now(), False, False) & _
                     "DateLastAck = " & SwString.StrSqlParam(Now(), False, True) & _
                     "WHERE DroneGlobalProcessID = " & intGlobalProcessID.ToString
            dbConn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
            Else

            End If

            If strError <> String.Empty Then
                strError = SwString.StrSqlErrorMsg("Unable to Post Drone Process Shutdown: " & strError, strSql, "")
            End If
            Return strError
        End Function
        ''' <summary>
        ''' Records a heartbeat made of the drone's version string, its message and a fresh
        ''' DateLastAck. The start and shutdown dates are left untouched, so the process's active
        ''' state does not change.
        ''' </summary>
        Public Shared Function PostDroneProcessAck(ByVal intGlobalProcessID As Integer, _
                                                   ByVal strDroneVersionNumber As String, _
                                                   ByVal strDroneAckMessage As String) As String
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "UPDATE DroneProcesses SET" & _
                     " DroneVersionNumber = " & SwString.StrSqlParam(strDroneVersionNumber, False) & _
                     "DroneAckMessage = " & SwString.StrSqlParam(strDroneAckMessage, False) & _
                     "DateLastAck = " & SwString.StrSqlParam(Now(), False, True) & _
                     "WHERE DroneGlobalProcessID = " & intGlobalProcessID.ToString
            dbConn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
            Else

            End If

            If strError <> String.Empty Then
                strError = SwString.StrSqlErrorMsg("Unable to Post Drone Process Ack: " & strError, strSql, "")
            End If
            Return strError
        End Function
        ''' <summary>
        ''' Returns every DroneProcesses row ordered by station name and then process number. A
        ''' non-empty error is rewritten to include the SQL, and the table may be Nothing in that
        ''' case.
        ''' </summary>
        Public Shared Function GetDroneProcesses(ByRef strError As String) As DataTable
            Dim strSql As String
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "SELECT * FROM DroneProcesses" & _
                     " ORDER BY DroneStationName, DroneProcessID"
            Dim datProcesses As DataTable = dbConn.ExecuteDataTable(strSql, "DroneProcesses", strError)
            If datProcesses Is Nothing Then

            Else

            End If

            If strError <> String.Empty Then
                strError = SwString.StrSqlErrorMsg("Unable to Get Drone Processes: " & strError, strSql, "")
            End If
            Return datProcesses
        End Function
        ''' <summary>
        ''' Deletes one DroneProcesses row by its global ID; a later GetDroneGlobalProcessID for the
        ''' same station and process would insert the pair again.
        ''' </summary>
        Public Shared Function DeleteDroneProcess(ByVal intGlobalProcessID As Integer) As String
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection()
            strSql = "DELETE FROM DroneProcesses" & _
                     " WHERE DroneGlobalProcessID = " & intGlobalProcessID.ToString
            dbConn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
            Else

            End If

            If strError <> String.Empty Then
                strError = SwString.StrSqlErrorMsg("Unable to Delete Drone Process: " & strError, strSql, "")
            End If
            Return strError
        End Function
    End Class
#End Region

#Region " Membership Users "
	Public class MembershipUsers
        ''' <summary>
        ''' Looks up the login name for a customer user number through qryCustomerUsersEx;
        ''' DeleteUser treats an empty result as a user it cannot remove and stops.
        ''' </summary>
        Public Shared Function GetUserName(ByVal intCustomerUserNumber As Integer, ByRef strError As String) As String
            Dim strSql As String
            Dim dbConn = PmUtilities.GetDatabaseConnection
            strSql = "SELECT UserName FROM qryCustomerUsersEx" & _
                     " WHERE CustomerUserNumber = " & intCustomerUserNumber.ToString
            Return dbConn.ExecuteScalarString(strSql, strError, "")
        End Function
        ''' <summary>
        ''' Same lookup as GetUserName, returning the Email column instead.
        ''' </summary>
        Public Shared Function GetUserEmail(ByVal intCustomerUserNumber As Integer, ByRef strError As String) As String
            Dim strSql As String
            Dim dbConn = PmUtilities.GetDatabaseConnection
            strSql = "SELECT Email FROM qryCustomerUsersEx" & _
                     " WHERE CustomerUserNumber = " & intCustomerUserNumber.ToString
            Return dbConn.ExecuteScalarString(strSql, strError, "")
        End Function
        ''' <summary>
        ''' Reports whether any membership user already has this email, compared in lower case
        ''' against LoweredEmail. False comes back both when no row matches and when the connection
        ''' or query fails, so strError is what tells the two apart.
        ''' </summary>
        Public Shared Function CheckIfEmailInUse(ByVal strEmail As String, ByRef strError As String) As Boolean
            Dim boolEmailInUse As Boolean = False
            Dim dbConn = PmUtilities.GetDatabaseConnection
            Dim swCmd = dbConn.Open(strError)
            If swCmd Is Nothing Then
            Else
                Dim strSql = "SELECT LoweredEmail FROM vw_aspnet_MembershipUsers" & _
                             " WHERE LoweredEmail = " & SwString.StrSql(strEmail.ToLower)
                Dim datEmails = swCmd.ExecuteDataTable(strSql, "User", strError)
                If datEmails Is Nothing Then
                ElseIf datEmails.Rows.Count = 0 Then
                Else
                    boolEmailInUse = True
                End If
            End If
            ' Close runs on every path, including when Open failed and no command was obtained.
            dbConn.Close()
            Return boolEmailInUse
        End Function
        ''' <summary>
        ''' Proposes an unused login name and returns it. It returns an empty string when no free
        ''' name was found or the database could not be used, and strError carries any database
        ''' error.
        ''' </summary>
        Public Shared Function GetNewUserName(ByVal strFirstName As String, ByVal strLastName As String, ByRef strError As String) As String
            Dim intNameCount As Integer
            Dim strName As String = String.Empty
            Dim dbConn = PmUtilities.GetDatabaseConnection
            Dim swCmd = dbConn.Open(strError)
            Dim strSql As String
            Dim dat As DataTable
            Dim boolUnique As Boolean
            If swCmd Is Nothing Then
            Else
                ' The root is the first letter of the first name plus the whole last name,
                ' lower-cased and passed through StrAlphaNumerics, so first name Ann and last name
                ' Lee give "alee". strFirstName must not be empty, since its first character is
                ' indexed.
                Dim strUserNameRoot As String = SwString.StrAlphaNumerics((strFirstName(0) & strLastName).ToLower)

                intNameCount = 0
                strName = strUserNameRoot
                ' Tries the root, then root1, root2 and so on, each against LoweredUserName. The
                ' candidate is already lower case, so it matches regardless of how the stored name
                ' is cased, and a failed query ends the loop with an empty name.
                Do Until boolUnique
                    strSql = "SELECT UserName FROM aspnet_Users" & _
                             " WHERE LoweredUserName = " & SwString.StrSql(strName)
                    dat = swCmd.ExecuteDataTable(strSql, "User", strError)
                    If dat Is Nothing Then
                        strName = String.Empty
                        Exit Do
                    ElseIf dat.Rows.Count = 0 Then
                        boolUnique = True  'name available
                    Else
                        intNameCount += 1
                        strName = strUserNameRoot & intNameCount.ToString
                        ' After root999 is found taken, the counter reaches 1000 and the search
                        ' gives up with an empty name; root1000 itself is never tried.
                        If intNameCount = 1000 Then
                            strName = String.Empty
                            Exit Do
                        End If
                    End If
                Loop
            End If

            dbConn.Close()
            Return strName
        End Function
        ''' <summary>
        ''' Creates a login in two stores: first an ASP.NET Membership user, then a CustomerUsers
        ''' row linked to it through the membership UserID. Returns the error text, empty on
        ''' success. A failure after Membership.CreateUser returns the error while the membership
        ''' user created here remains.
        ''' </summary>
        Public Shared Function CreateUser(ByVal swCmd As SwDbCommand, _
                                          ByVal intCustomerAccountNumber As Integer, _
                                          ByVal strUserName As String, _
                                          ByVal strPassword As String, _
                                          ByVal strEmail As String, _
                                          ByVal strFirstName As String, _
                                          ByVal strLastName As String, _
                                          ByVal boolIsAccountManager As Boolean, _
                                          ByVal boolIsAllowedToOrder As Boolean, _
                                          ByVal boolIsApproved As Boolean) As String
            Dim guidUserId As Guid
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim strField As String = String.Empty
            Dim dbConn As SwDbConnection = Nothing

            ' With no command supplied, the method opens and later closes its own connection; a
            ' command supplied by the caller is used as is and left open for the caller.
            If swCmd Is Nothing Then
                dbConn = PmUtilities.GetDatabaseConnection
                swCmd = dbConn.Open(strError)
                If swCmd Is Nothing Then
                    strError = "Unable to open database connection: " & strError
                    GoTo LABEL_EXIT
                End If
            End If

            'Create Membership Account
            Dim mUser As MembershipUser
            Try
                ' Membership.CreateUser throws MembershipCreateUserException for rejected input
                ' such as a duplicate name or an invalid password, and its message becomes the
                ' returned error.
                mUser = Membership.CreateUser(strUserName, strPassword, strEmail)
            Catch ex As MembershipCreateUserException
                strError = ex.Message
                strError = SwString.StrSqlErrorMsg("Unable to create Membership record", strError, strField)
                GoTo LABEL_EXIT
            End Try
            ' Approval is applied after creation and saved with UpdateUser, since the
            ' three-argument CreateUser overload has no approval parameter.
            mUser.IsApproved = boolIsApproved
            Try
                Membership.UpdateUser(mUser)
            Catch ex As Exception
                strError = ex.Message
                strError = SwString.StrSqlErrorMsg("Unable to update Membership record", strError, strField)
                GoTo LABEL_EXIT
            End Try

            'Get UserID
            strField = "SELECT UserID FROM aspnet_Users" & _
                       " WHERE UserName = " & SwString.StrSql(strUserName)
            ' The new membership user's UserID is read back from aspnet_Users by name; an empty
            ' Guid means it was not found and stops the method before any CustomerUsers row is
            ' written.
            guidUserId = swCmd.ExecuteScalarGuid(strField, strError)
            If guidUserId = Guid.Empty Then
                strError = SwString.StrSqlErrorMsg("Unable to find Membership record", strError, strField)
                GoTo LABEL_EXIT
            End If

            'Create User
            strSql = "INSERT INTO CustomerUsers (aspnet_UserID, CustomerAccountNumber, FirstName, LastName, IsAccountManager, IsAllowedToOrder) VALUES (" & _
                SwString.StrSqlParam(guidUserId.ToString, False) & _
                SwString.StrSqlParam(intCustomerAccountNumber, False) & _
                SwString.StrSqlParam(strFirstName, 255, False) & _
                SwString.StrSqlParam(strLastName, 255, False) & _
                SwString.StrSqlParam(SwInteger.IIf(boolIsAccountManager, 1, 0), False) & _
                SwString.StrSqlParam(SwInteger.IIf(boolIsAllowedToOrder, 1, 0), True) & _
                ")"
            ' The GUID is stored as text in aspnet_UserID and the two flags as 1 or 0, while first
            ' and last names go through the StrSqlParam overload that also takes 255. Zero
            ' affected rows is treated as failure.
            If swCmd.ExecuteNonQuery(strSql, strError) = 0 Then
                strError = SwString.StrSqlErrorMsg("Unable to create User record", strError, strSql)
                GoTo LABEL_EXIT
            Else

            End If

LABEL_EXIT:
            ' Only a connection opened by this method is closed here; dbConn stays Nothing when
            ' the caller supplied the command.
            If dbConn IsNot Nothing Then dbConn.Close()
            Return strError
        End Function
        ''' <summary>
        ''' Updates an existing login in the same two stores CreateUser writes. The Membership user
        ''' found by name gets its lock state and email, then the CustomerUsers row gets names and
        ''' flags. Returns the error text, empty on success; the user name and password are not
        ''' changed here.
        ''' </summary>
        Public Shared Function UpdateUser(ByVal swCmd As SwDbCommand, _
                                          ByVal intCustomerUserNumber As Integer, _
                                          ByVal strUserName As String, _
                                          ByVal strEmail As String, _
                                          ByVal strFirstName As String, _
                                          ByVal strLastName As String, _
                                          ByVal boolIsAccountManager As Boolean, _
                                          ByVal boolIsAllowedToOrder As Boolean, _
                                          ByVal boolIsLockedOut As Boolean) As String
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim strField As String = String.Empty
            Dim dbConn As SwDbConnection = Nothing

            If swCmd Is Nothing Then
                dbConn = PmUtilities.GetDatabaseConnection
                swCmd = dbConn.Open(strError)
                If swCmd Is Nothing Then
                    strError = "Unable to open database connection: " & strError
                    GoTo LABEL_EXIT
                End If
            End If

            'Update Membership Account
            Dim mUser As MembershipUser
            Try
                ' Membership.GetUser returns Nothing for an unknown name, which the following
                ' check turns into an error.
                mUser = Membership.GetUser(strUserName)
            Catch ex As MembershipCreateUserException
                strError = ex.Message
                strError = SwString.StrSqlErrorMsg("Unable to get Membership record", strError, strField)
                GoTo LABEL_EXIT
            End Try
            If mUser Is Nothing Then
                strError = SwString.StrSqlErrorMsg("Unable to find Membership record", strError, strField)
                GoTo LABEL_EXIT
            End If
            ' The lock state changes only when it differs from the requested one. A locked user is
            ' unlocked when boolIsLockedOut is False, an unlocked user is locked through
            ' SwMembership.LockOutUser when it is True, and matching states are left alone.
            If mUser.IsLockedOut And Not boolIsLockedOut Then
                mUser.UnlockUser()
            ElseIf Not mUser.IsLockedOut And boolIsLockedOut Then
                SwMembership.LockOutUser(mUser, dbConn)
            End If
            ' The new email only reaches the membership store once UpdateUser runs below.
            mUser.Email = strEmail
            Try
                Membership.UpdateUser(mUser)
            Catch ex As Exception
                strError = ex.Message
                strError = SwString.StrSqlErrorMsg("Unable to update Membership record", strError, strField)
                GoTo LABEL_EXIT
            End Try

            'Update User
            strSql = "UPDATE CustomerUsers SET" & _
                    " FirstName = " & SwString.StrSqlParam(strFirstName, False) & _
                    "LastName = " & SwString.StrSqlParam(strLastName, False) & _
                    "IsAccountManager = " & SwString.StrSqlParam(SwInteger.IIf(boolIsAccountManager, 1, 0), False) & _
                    "IsAllowedToOrder = " & SwString.StrSqlParam(SwInteger.IIf(boolIsAllowedToOrder, 1, 0), True) & _
                    " WHERE CustomerUserNumber = " & intCustomerUserNumber.ToString
            ' The row is matched by CustomerUserNumber, not by user name, and zero affected rows,
            ' such as for an unknown number, becomes an error.
            If swCmd.ExecuteNonQuery(strSql, strError) = 0 Then
                strError = SwString.StrSqlErrorMsg("Unable to update User record", strError, strSql)
                GoTo LABEL_EXIT
            Else

            End If

LABEL_EXIT:
            If dbConn IsNot Nothing Then dbConn.Close()
            Return strError
        End Function
        ''' <summary>
        ''' Removes a login from both stores, Membership first and then the CustomerUsers row,
        ''' resolving the user name from the number through GetUserName. Returns the error text,
        ''' empty on success.
        ''' </summary>
        Public Shared Function DeleteUser(ByVal intCustomerUserNumber As Integer) As String
            Dim strSql As String
            Dim strError As String = String.Empty
            Dim strUserName As String = GetUserName(intCustomerUserNumber, strError)

            ' An empty name stops here before anything is deleted. The returned text is whatever
            ' GetUserName left in strError, which can be empty when the number simply matched no
            ' user.
            If strUserName = String.Empty Then GoTo LABEL_EXIT

            'Delete Membership Account
            Try
                ' The True argument asks the Membership provider to delete the user's related data
                ' as well; a failure here leaves the CustomerUsers row untouched.
                Membership.DeleteUser(strUserName, True)
            Catch ex As Exception
                strError = "Unable to delete " & strUserName & " from Membership: " & ex.Message
                GoTo LABEL_EXIT
            End Try

            'Delete User
            Dim dbConn = PmUtilities.GetDatabaseConnection
            ' The CustomerUsers row is deleted only after the Membership delete succeeded, on a
            ' connection taken for this statement alone.
            strSql = "DELETE FROM CustomerUsers WHERE CustomerUserNumber = " & intCustomerUserNumber.ToString
            dbConn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
                GoTo LABEL_EXIT
            End If

LABEL_EXIT:
            Return strError
        End Function
    End Class
#End Region

End Class
