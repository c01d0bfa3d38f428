' Repeatedly scans each configured folder and routes the files it finds, waiting up to 60 seconds
' between passes. Files ending in .msg or .eml are loaded as email and matched by recipient domain
' and alias to an account. They are then handed to RunStudio through a launch command file. Other
' files are uploaded to the projects whose node alias is carried in the file name. ProcessingLoop
' drives ProcessFolders, which calls ProcessFolder for each non-empty folder, and that branches to
' ProcessEmail or ProcessFile. Files that cannot be handled go to a Rejected subfolder beside
' them, and a counter shared across all folders caps emails per day.
Imports System.Text.RegularExpressions
Imports System.Threading

Imports Aldenor.Data
Imports Aldenor.Email
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.Server
Imports Aldenor.Types

''' <summary>
''' Service thread whose whole work is ProcessingLoop; every other member runs on that one thread,
''' so EmailLimitCounter needs no locking here.
''' </summary>
Public Class SwEmailMonitor
    Inherits SwStudioServiceThread

    Public Sub New(studioService As AldenorWindowsService)
        MyBase.New(studioService)
        ' The daily email count starts at zero for each new monitor; ProcessingLoop resets it
        ' again every 24 hours.
        EmailLimitCounter = 0
    End Sub

    Protected Overrides Sub Execute()
        ' Execute runs for the life of the thread and returns only once ProcessingLoop leaves its
        ' loop.
        ProcessingLoop()
    End Sub

    Protected Overrides ReadOnly Property ThreadName As String
        Get
            Return "Email Monitor"
        End Get
    End Property

    ''' <summary>
    ''' Returns the time elapsed since midnight, for example 14:30:05 gives a TimeSpan of 14 hours,
    ''' 30 minutes and 5 seconds.
    ''' </summary>
    Private Shared Function GetCurrentTime() As TimeSpan
        Dim dt As DateTime = DateTime.Now
        Return dt - dt.Date
    End Function


    ''' <summary>
    ''' The inner Try keeps one failed pass from ending the thread, so the next pass still runs. The
    ''' outer Try only catches what escapes the loop itself.
    ''' </summary>
    Private Sub ProcessingLoop()
        ' The reset time is 24 hours after the loop starts, not midnight. A thread started at
        ' 09:15 clears the counter at 09:15 each following day.
        Dim timeToResetEmailCount As DateTime = DateTime.Now.AddDays(1)

        Try
            While Not Stopped
                Try
                    If DateTime.Now >= timeToResetEmailCount Then
                        ' The new reset time is one day after the old one, not one day after now,
                        ' so the reset time keeps the same clock time even if a pass runs late.
                        timeToResetEmailCount = timeToResetEmailCount.AddDays(1)
                        EmailLimitCounter = 0
                    End If

                    ProcessFolders()

                    'Wait for 60 seconds for a stop or pause event. If neither one happens, then we will process all of the folders again.
                    Select Case WaitHandle.WaitAny(New WaitHandle() {StopEvent, PauseEvent}, 60000)
                        ' WaitAny gives the index of the signalled handle, 0 for StopEvent and 1
                        ' for PauseEvent. After a 60 second timeout it matches neither case and
                        ' the loop simply scans again.
                        Case 0
                            LogEntry("thread received stop request")
                        Case 1
                            LogEntry("thread received pause request")
                            ' While paused no scanning happens; this second wait has no timeout
                            ' and ends only on stop (index 0) or continue (index 1).
                            Select Case WaitHandle.WaitAny(New WaitHandle() {StopEvent, ContinueEvent})
                                Case 1
                                    LogEntry("thread received continue request")
                                    'Setting this event to default kind of means that we "paused" with it set to off. Otherwise, the program would come right back
                                    ContinueEvent.Reset()
                                ' Stop while paused is only logged here; the While condition
                                ' decides whether the loop ends.
                                Case Else
                                    LogEntry("thread received stop request")
                            End Select
                    End Select
                Catch ex As Exception
                    ProcessError(ex.Message)
                End Try
            End While
        Catch ex As Exception
            ProcessError(ex.Message)
        End Try

        LogEntry("exiting processing loop")
    End Sub

    Private Sub ProcessFolders()
        ' Without a service or status reporter the pass is skipped entirely, since later steps
        ' report counts through them.
        If StudioService Is Nothing OrElse StudioService.StatusReporter Is Nothing Then Exit Sub

        StudioService.StatusReporter.IncrementNumberOfFolderScans()

        ' Folders are handled in the order they appear in the settings list, and a missing or
        ' empty folder is skipped without stopping the others.
        For Each folderName As String In StudioService.ServiceSettings.FolderList
            If Not FolderHasFiles(folderName) Then
                Continue For
            End If

            ProcessFolder(folderName)
        Next
    End Sub

    ''' <summary>
    ''' Returns False both for a folder that does not exist, which is logged, and for one with no
    ''' files, which is not logged.
    ''' </summary>
    Private Function FolderHasFiles(strFolder As String) As Boolean
        If Not SwDirectory.DirectoryExists(strFolder) Then
            LogEntry("Could not find directory " & strFolder)
            Return False
        End If

        Dim vList As List(Of String)
        vList = SwDirectory.DirectoryGetFilesAsList(strFolder, "", "")
        If (vList.Count = 0) Then
            Return False
        End If

        Return True
    End Function

    Private Sub ProcessFolder(strFolder As String)
        ' The listing is taken again here rather than reused from FolderHasFiles, so files that
        ' appear or disappear between the two calls are picked up.
        Dim fileList = SwDirectory.DirectoryGetFilesAsList(strFolder, "", "")
        If fileList.Count = 0 Then Return

        Dim eml As SwEmailMessage
        For Each strFile As String In fileList
            ' Files still in use are left in place for a later pass, but they still count toward
            ' files processed at the end of the iteration.
            If Not SwFile.FileIsInUse(strFile) Then
                If IsEmail(strFile) Then
                    Dim strError As String = String.Empty
                    eml = Nothing
                    Try
                        Try
                            ' Loading here is only a check that the file reads as email;
                            ' ProcessEmail loads it again for its recipients.
                            eml = SwEmailMessage.LoadEmail(strFile, "")
                        Catch ex As Exception
                            MoveFileToRejected(strFile, "Loading email failed for the following reason: " & ex.Message, eml, strError)
                            If strError <> String.Empty Then ProcessError(strError)
                            ' After a load failure Continue For skips both the email counter and
                            ' the files-processed count for this file.
                            Continue For
                        End Try


                        ' The limit is checked before the size, so once the daily cap is reached
                        ' every email is rejected for that reason, however small it is.
                        If EmailLimitCounter >= StudioService.ServiceSettings.MaxEmailsToProcess Then
                            MoveFileToRejected(strFile, "Maximum Emails Exceeded", eml, strError)
                            ProcessError(strError)
                        ElseIf SwFile.FileSize(strFile) / 1024 ^ 2 > StudioService.ServiceSettings.MaxEmailSizeAllowedMb Then
                            MoveFileToRejected(strFile, "Email Exceededs Maximum Size", eml, strError)
                            ProcessError(strError)
                        Else
                            ProcessEmail(eml, strFile)
                        End If

                        ' The counter rises for rejected emails as well as processed ones, so it
                        ' counts attempts, not successful transfers.
                        EmailLimitCounter += 1
                    Catch ex As Exception
                        StudioService.ProcessError(ex.Message)
                    End Try

                Else
                    ProcessFile(strFile)
                End If
            End If

            StudioService.StatusReporter.IncrementNumberOfFilesProcessed()
        Next
    End Sub

    Private Shared Function IsEmail(strFileFP As String) As Boolean
        ' Only the msg and eml extensions count as email. Otherwise the function ends without a
        ' Return and gives the Boolean default, False.
        If SwFile.FileSpecIsFileExt(strFileFP, "msg") OrElse SwFile.FileSpecIsFileExt(strFileFP, "eml") Then Return True
    End Function

    ''' <summary>
    ''' On return strError is empty when the move succeeded and the notification was sent. Otherwise
    ''' it holds a message describing which step failed.
    ''' </summary>
    Private Sub MoveFileToRejected(strFileFullPath As String, strRejectedReason As String, emailObject As SwEmailMessage, ByRef strError As String)
        LogEntry("File """ & strFileFullPath & """ moved to rejected folder.  Reason: " & strRejectedReason)
        Dim strMessage = "Unable to process email '" & SwFile.FileSpecFileName(strFileFullPath) & "'" & vbCrLf & "Rejected Reason: " & strRejectedReason & vbCrLf
        ' The Rejected folder is created inside the folder that holds the file, so each monitored
        ' folder gets its own Rejected subfolder.
        Dim strRejDestFP As String = SwFile.FileSpecWithTrailingSlash(SwFile.FileSpecPath(strFileFullPath, True)) & "Rejected\"
        strError = SwDirectory.DirectoryEnsureExists(strRejDestFP)
        If strError <> String.Empty Then
            strMessage &= "Unable to create folder: '" & strRejDestFP & "'" & vbCrLf & "Error: " & strError & vbCrLf
        Else
            ' The file keeps its own name in Rejected. The False argument is passed through to
            ' FileMove, and a failure there is reported through the returned error string.
            strError = SwFile.FileMove(strFileFullPath, strRejDestFP & SwFile.FileSpecFileName(strFileFullPath), False)
            If strError <> String.Empty Then
                strMessage &= "Unable to move file to folder: '" & strRejDestFP & "'" & vbCrLf & "Error: " & strError & vbCrLf
            Else
                ' The rejection counter and the notification are reached only after the file has
                ' been moved.
                StudioService.StatusReporter.IncrementFilesRejected()

                Dim strFileSendersStuff As String = String.Empty

                If emailObject IsNot Nothing Then
                    ' Both recipient lists from GetAllRecipents are merged with a case-insensitive
                    ' Union, so an address that appears in both is listed once.
                    Dim recipentList = emailObject.GetAllRecipents(True).Union(emailObject.GetAllRecipents(False), StringComparer.CurrentCultureIgnoreCase)
                    strFileSendersStuff = "Original Email Recipentents:"
                    For Each recipentName As String In recipentList
                        strFileSendersStuff &= vbCrLf & vbTab & recipentName
                    Next
                Else
                    ' When the email could not be loaded there is no recipient list, so the
                    ' notification says so instead.
                    strFileSendersStuff = "Email Recipients could not be determined, an error occurred while reading email file."
                End If

                Dim strEmailSubjectStuff As String = String.Empty
                If emailObject IsNot Nothing Then
                    strEmailSubjectStuff = "Original Email Subject: '" & emailObject.Subject & "'" & vbCrLf
                End If

                Dim strSendStudioServiceRejectedFileEmail As String =
                    "An email has been rejected by the " & VeltaLiaGlobals.Current.ApplicationTitle & " service" &
                    " for the following reason" & vbCrLf & vbCrLf &
                    "File: '" & SwFile.FileSpecFileName(strFileFullPath) & "'" & vbCrLf &
                    "Reason for rejection: '" & strRejectedReason & "'" & vbCrLf &
                    "File moved to folder: '" & strRejDestFP & "'" & vbCrLf &
                    strEmailSubjectStuff &
                    strFileSendersStuff

                Dim strSendStudioServiceRejectedFileEmailSubject As String = "An email forwarded to " & VeltaLiaGlobals.Current.ApplicationTitle & " has been rejected"
                Dim strFromAddress As String = String.Empty
                If emailObject IsNot Nothing Then strFromAddress = emailObject.FromAddress
                ' The notice goes to the original sender's address, or an empty address when the
                ' email never loaded.
                StudioService.SendEmail(strSendStudioServiceRejectedFileEmailSubject, strSendStudioServiceRejectedFileEmail, strFromAddress, False)
                ' Clearing the message here makes strError empty below, which is how callers tell
                ' that the rejection succeeded.
                strMessage = String.Empty
            End If
        End If
        strError = strMessage
    End Sub

    Private Sub ProcessEmail(emailObject As SwEmailMessage, strEmailFullPath As String)
        ' Shared rejection step for this email. It moves the original file to Rejected with the
        ' exception's message as the reason, then passes any move error to ProcessError.
        Dim moveToRejected As Action(Of SwEmailMessage, Exception) =
                Sub(eml, ex)
                    Dim strRejectedReason As String = ex.Message
                    Dim strMoveError As String = String.Empty
                    MoveFileToRejected(strEmailFullPath, strRejectedReason, eml, strMoveError)
                    ProcessError(strMoveError)
                End Sub

        Dim emailMessage As SwEmailMessage = Nothing
        Try
            emailMessage = SwEmailMessage.LoadEmail(strEmailFullPath, "")
            ' Only the list from GetAllRecipents(True) is checked for account domains; each
            ' address is handled in its own Try.
            Dim recipients As IEnumerable(Of String) = emailMessage.GetAllRecipents(True)
            Dim foundValidDomain As Boolean = False
            Dim strError2 As String = String.Empty
            Dim recipientError As Exception = Nothing
            For Each rec As String In recipients
                Dim strCopyError As String = String.Empty
                Try
                    Dim strRecipient = rec.Trim()

                    '...from the email (recipient) address, isolate the domain
                    Dim index As Integer = rec.IndexOf("@"c)
                    Dim domainLength As Integer = rec.Length - index - 1
                    If domainLength <= 0 Then Continue For

                    Dim domain As String = SwString.StrRight(rec.Trim(), domainLength)
                    domain = domain.ToLower()

                    ' The alias is the part before "@", lowercased to match GetDomainMapping,
                    ' which compares against lowercased suffixes.
                    Dim alias1 As String = SwString.StrLeft(strRecipient, index)
                    alias1 = alias1.ToLower()

                    Dim mapping = GetDomainMapping(domain, alias1)
                    ' Addresses on unmapped domains are skipped quietly; only if no address maps
                    ' at all is the email rejected after the loop.
                    If mapping Is Nothing Then Continue For

                    foundValidDomain = True
                    Dim accountNum = mapping.AccountNumber
                    ' The matched suffix is cut from the alias before it is passed on. With suffix
                    ' "-acme", alias "bob-acme" becomes "bob", and an empty suffix leaves it
                    ' unchanged.
                    alias1 = SwString.StrLeft(alias1, alias1.Length - mapping.AliasSuffix.Length)
                    CopyEmailToStudio(strEmailFullPath, accountNum, alias1, emailObject, strCopyError)
                    If strCopyError <> String.Empty Then
                        ' Turning the error string into an exception routes it through the
                        ' per-recipient catch. One failing recipient is recorded while the
                        ' remaining recipients are still tried, and the email is rejected once
                        ' after the loop.
                        Throw New Exception(strCopyError)
                    End If
                Catch ex As Exception
                    Dim convertedException As New Exception("An error occurred while processing email address " & rec & ": " & ex.Message)
                    ' Only the first recipient failure is kept, and it becomes the rejection
                    ' reason; later failures are dropped, though their copies were still
                    ' attempted.
                    If recipientError Is Nothing Then recipientError = convertedException
                End Try
            Next

            If recipientError IsNot Nothing Then
                moveToRejected(emailMessage, recipientError)
                Exit Sub
            End If

            ' Reached only when no recipient failed, so a missing domain mapping is the one reason
            ' left to reject the email.
            If Not foundValidDomain Then
                Dim strError As String = String.Empty
                If strError2 = String.Empty Then
                    MoveFileToRejected(strEmailFullPath, "No valid domain was found", emailObject, strError)
                Else
                    MoveFileToRejected(strEmailFullPath, "No valid alias was found", emailObject, strError)
                End If
                ProcessError(strError)
                Exit Sub
            End If

            ' This is reached only when every recipient was processed without a failure and a
            ' valid domain was found.
            SwFile.FileDelete(strEmailFullPath, False, "")
        Catch ex As Exception
            Dim convertedException As New Exception("An error occurred while processing email located at """ & strEmailFullPath & """: " & ex.Message)
            moveToRejected(emailMessage, convertedException)
        End Try
    End Sub

    ''' <summary>
    ''' Two passes over the mappings for the domain. The first takes a mapping whose non-empty
    ''' suffix ends the alias. The second falls back to a mapping with a blank suffix. For example,
    ''' alias "bob-acme" picks suffix "-acme" over a blank one.
    ''' </summary>
    Private Function GetDomainMapping(strDomain As String, strAlias As String) As VeltaLiaServiceDomainMapping
        ' The domain passed in is already lowercase, so lowercasing the stored domain makes the
        ' match case-insensitive.
        Dim result As IEnumerable(Of VeltaLiaServiceDomainMapping) = From mapping As VeltaLiaServiceDomainMapping In
                StudioService.ServiceSettings.DomainMappingList
                                                                 Where mapping.Domain.ToLower() = strDomain
        Dim retval As VeltaLiaServiceDomainMapping = Nothing
        retval = result.FirstOrDefault(Function(mapping) mapping.AliasSuffix.Trim() <> String.Empty AndAlso
                                                         strAlias.EndsWith(mapping.AliasSuffix.ToLower()))
        If retval Is Nothing Then
            retval = result.FirstOrDefault(Function(mapping) mapping.AliasSuffix.Trim() = String.Empty)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' strError stays empty on success. An invalid alias reported by the program comes back through
    ''' it, and other program errors are handled here by moving the InProcess copy.
    ''' </summary>
    Private Sub CopyEmailToStudio(strEmailFilePathOrig As String, intAcctNum As Integer, strAlias As String, emailObject As SwEmailMessage,
                          ByRef strError As String)
        Dim tempDir As String = VeltaLiaGlobals.Current.TempFilePath(True)
        SwDirectory.DirectoryEnsureExists(tempDir)

        ' The launch file has a fixed name in the temp folder, and any old one is deleted first so
        ' that a previous email's commands cannot be reused.
        Dim strLaunchFileFP As String = tempDir & "UploadEmail.stcmd"

        If SwFile.FileExists(strLaunchFileFP) Then SwFile.FileDelete(strLaunchFileFP, False, "")

        Dim parentDirectory = SwFile.FileSpecPath(strEmailFilePathOrig, True)
        ' The working copy goes into an InProcess subfolder, so the original stays in the
        ' monitored folder until ProcessEmail deletes or rejects it.
        Dim inprocessDirectory = parentDirectory & "InProcess\"
        Dim rejectedDirectory = parentDirectory & "Rejected\"
        SwDirectory.DirectoryEnsureExists(rejectedDirectory)

        Dim strInProcessEmailFilePath As String = inprocessDirectory & SwFile.FileSpecFileName(strEmailFilePathOrig)

        'Make sure the directories exist
        strError = SwDirectory.DirectoryEnsureExists(inprocessDirectory)

        If strError <> String.Empty Then Exit Sub

        ' The InProcess copy is overwritten on each call, so an email sent to several accounts is
        ' copied again for each recipient.
        strError = SwFile.FileCopy(strEmailFilePathOrig, strInProcessEmailFilePath, True)
        If strError <> String.Empty Then Exit Sub
        Dim inProcessCopyHandled As Boolean = False

        Try
            Dim launchCommands As New VeltaLiaLaunchCommands()
            launchCommands.AccountNumber = intAcctNum
            launchCommands.EmailFilePath = strInProcessEmailFilePath
            launchCommands.NodeAlias = strAlias

            launchCommands.LaunchDebugger = StudioService.DebugStudio
            launchCommands.LaunchedByService = True

            ' An early Exit Sub here still runs the Finally block, so the InProcess copy is
            ' removed when saving the launch file fails.
            launchCommands.SaveToFile(strLaunchFileFP, strError) : If strError <> String.Empty Then Exit Sub

            Dim strOutput As String = String.Empty
            Dim strProgramError As String = String.Empty
            Dim intErrNum As Integer = 0
            RunStudio(strLaunchFileFP, strOutput, strProgramError, intErrNum)
            ' A nonzero exit code with no error text is turned into an error message, so a silent
            ' failure is still reported.
            If strProgramError = String.Empty AndAlso intErrNum <> 0 Then strProgramError = VeltaLiaGlobals.Current.ApplicationTitle & " returned with an error code: " & intErrNum.ToString()
            If strProgramError <> String.Empty Then
                ' An error string that parses as a service error is treated as an alias error
                ' and returned, so ProcessEmail rejects the original once after its loop. Any
                ' other error moves the InProcess copy via HandleEmailError.
                Dim serviceError As VeltaLiaServiceError = VeltaLiaServiceError.BuildFromServiceErrorString(strProgramError)
                If serviceError IsNot Nothing Then
                    'Alias Error
                    Dim erroredAlias As String = serviceError.EmailAlias
                    strError = "Invalid Email Alias: " & serviceError.EmailAlias
                Else
                    ' The error text did not parse as a service error, so the InProcess copy is
                    ' moved to Rejected here and the flag stops Finally from deleting it.
                    HandleEmailError(strInProcessEmailFilePath, rejectedDirectory, strProgramError)
                    inProcessCopyHandled = True
                End If
            End If
        Finally
            ' Apart from the case handled by HandleEmailError, the InProcess copy is always
            ' removed, whether the run succeeded or failed.
            If Not inProcessCopyHandled Then SwFile.FileDelete(strInProcessEmailFilePath, False, "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves a failed working copy into Rejected under a free name and reports the outcome through
    ''' ProcessError, whether or not the move worked.
    ''' </summary>
    Private Sub HandleEmailError(strEmailFilePath As String, strRejectedDirectory As String, strError As String)
        'Try to move the file to the rejected directory
        Dim strEmailFileName = SwFile.FileSpecFileName(strEmailFilePath)
        Dim rejectedFilePath As String = strRejectedDirectory & strEmailFileName
        Dim i As Integer = 0
        'Increment i until we find an open file name
        Do While SwFile.FileExists(rejectedFilePath)
            i += 1
            ' Numbers are tried in order. If "mail.eml" exists the next try is "mail(1).eml", then
            ' "mail(2).eml", until one is free.
            rejectedFilePath = strRejectedDirectory & SwFile.FileSpecFilePrefix(strEmailFileName) & "(" & i & ")." & SwFile.FileSpecFileExt(strEmailFileName)
        Loop

        Dim tmpError As String = SwFile.FileMove(strEmailFilePath, rejectedFilePath, False)
        If tmpError = String.Empty Then
            'Add error log entry and email indicating error.
            ProcessError("Could not tranfer email " & strEmailFileName & " to studio, email has been moved to: " & rejectedFilePath & vbCrLf &
                            vbTab & "Email transfer failed for the following reason: " & strError)
        Else
            'Add error log entry and email indicating error, and that the file could not be moved to the rejected directory.
            ProcessError("Could not transfer email " & strEmailFileName & " to studio, also could not move the file to the rejected directory (" &
                            tmpError & ")" &
                            ", so it has been left in the processing directory." & vbCrLf &
                            vbTab & "The initial email transfer failed for the following reason: " & strError)
        End If
    End Sub

    ''' <summary>
    ''' Handles a non-email file: takes the alias and real name from the file name, renames the
    ''' file, uploads it to each matching node and project, then deletes it.
    ''' </summary>
    Private Sub ProcessFile(strFile As String)
        Dim strModifiedFilePath = SwFile.FileSpecPath(strFile, True)
        Dim strFileNameOnly = SwFile.FileSpecFileName(strFile)
        Dim strError As String = String.Empty
        Dim tableAliases = GetAliasTable()

        ' The lambda captures strFile itself, so after the rename below it moves the renamed file,
        ' not the original name.
        Dim cleanupFile As Action =
                Sub()
                    Dim rejectedFolder = SwFile.FileSpecWithTrailingSlash(strModifiedFilePath) & "Rejected\"
                    SwDirectory.DirectoryEnsureExists(rejectedFolder)
                    strError = SwFile.FileMove(strFile, rejectedFolder & strFileNameOnly, False)
                    If strError <> String.Empty Then ProcessError("Unable to move file to rejected folder: " & strError)
                End Sub

        Dim fileAlias As String = String.Empty
        Dim actualFileName = String.Empty
        If ParseFileName(strFileNameOnly, actualFileName, fileAlias) Then
            ' The file is renamed in its own folder to the name without the alias, so the upload
            ' uses the real file name.
            strError = SwFile.FileMove(strFile, strModifiedFilePath & actualFileName, False)
            If strError <> String.Empty Then
                ProcessError("Unable to move file '" & strFile & "': " & strError)
                Exit Sub
            Else
                'As soon as we move the file, we need to set the file name so that we use the correct file name from here on
                strFile = strModifiedFilePath & actualFileName
            End If
        Else
            ProcessError("No alias name was found in the file '" & strFile & "'")
            cleanupFile()
            Exit Sub
        End If

        Dim matches As List(Of DataRow) = GetMatchingAliasRecords(fileAlias, tableAliases)
        ' A valid name whose alias matches no record is moved to Rejected, keeping its renamed
        ' form.
        If matches.Count < 1 Then
            ProcessError("Unable to find alias match for file '" & strFile & "'")
            cleanupFile()
            Exit Sub
        End If

        For Each m As DataRow In matches
            Dim intNodeId = SwDataRow.GetIntegerValue(m, "NodeId", 0, 0)
            Dim intProjectId = SwDataRow.GetIntegerValue(m, "ProjectId", 0, 0)
            ' Each matching alias row gets its own upload; AddFileToProject only logs failures, so
            ' the loop always goes on to the next row.
            AddFileToProject(intNodeId, intProjectId, strFile)
        Next

        ' The file is deleted once every upload has been attempted.
        SwFile.FileDelete(strFile, False, "")
    End Sub

    Private Function GetAliasTable() As DataTable
        Dim conn As SwDbConnection = VeltaLiaDatabase.GetConnection()
        ' The extra lowercased AliasLower column lets the DataView filter in
        ' GetMatchingAliasRecords match without regard to case.
        Dim strSql = "SELECT * , Lower(Alias) as AliasLower FROM VeltaLiaGraphNodeAliases"
        Dim strError As String = String.Empty
        Return conn.ExecuteDataTable(strSql, "VeltaLiaEmailAliases", strError)
    End Function

    ''' <summary>
    ''' Returns True with both outputs set, or False when no alias is found. "report.pdf@sales"
    ''' gives file "report.pdf" and alias "sales". "[sales]report.pdf" gives alias "sales" and file
    ''' "report.pdf".
    ''' </summary>
    Private Function ParseFileName(strFileName As String, ByRef strActualFileName As String, ByRef strAlias As String) As Boolean
        'Figure out how to parse the file name
        'OK, for now, we are going to figure out how to parse the file name. There are two things that we will be looking for
        '1) If there is a "@" character in the name, then we will look at the Alias and File name before and after the "@"
        '2) We will also look at the text within brackets "[Alias]filename.ext"
        Dim names As String() = Nothing
        If strFileName.Contains("@") Then
            ' Only the first two parts after splitting on "@" are used, so "a@b@c" gives file "a"
            ' and alias "b".
            names = strFileName.Split("@"c)
            If names.Length <= 1 Then
                Return False
            End If

            strActualFileName = names(0)
            strAlias = names(1)
            Return True
        Else
            ' The bracketed alias may hold only word characters, "=", "-", "_" and "."; the first
            ' such bracket gives the alias.
            Dim rx As New Regex("\[(\w|=|\-|_|\.)+\]")
            Dim matchResult As MatchCollection = rx.Matches(strFileName)
            If matchResult.Count > 0 Then
                strAlias = SwString.StrFindInsideDelimiters(matchResult(0).Value, "[", "]")
                ' The real file name is everything after the last "]", which need not be the
                ' bracket that supplied the alias.
                strActualFileName = strFileName.Substring(strFileName.LastIndexOf("]") + 1)
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns each row whose comma- or semicolon-separated Alias list holds the alias exactly,
    ''' ignoring case. An empty list means no match.
    ''' </summary>
    Private Function GetMatchingAliasRecords(strAlias As String, dt As DataTable) As List(Of DataRow)
        Dim list As New List(Of DataRow)
        strAlias = strAlias.ToLower()

        Dim dv As New DataView(dt)
        ' The LIKE filter with "%" on both ends is only a rough pass by substring. Alias "sales"
        ' also lets through "presales", which the exact check below drops.
        dv.RowFilter = "AliasLower LIKE " & SwString.StrSql("%" & strAlias & "%")
        For Each drv As DataRowView In dv
            Dim dr As DataRow = drv.Row
            'Even if the alias name matches, we still need to make sure that we explicitly match the alias.
            'Aliases have a list of comma and semicolon delimited aliases. So we will need to break the alias into its parts
            'and then make sure that part is exactly equal
            Dim strAliases As String = SwDataRow.GetStringValue(dr, "Alias", "", "").ToLower()
            ' For "Sales; Support", the lowercased parts "sales" and " support" are trimmed before
            ' comparing, so "support" matches. Exit For adds the row only once.
            For Each s As String In strAliases.Split(";"c, ","c)
                If s.Trim() = strAlias Then
                    list.Add(dr)
                    Exit For
                End If
            Next
        Next

        Return list
    End Function

    Private Sub AddFileToProject(intNodeId As Integer, intProjectId As Integer, strFileFP As String)
        Dim dataTransfer As New VeltaLiaNetworkDataTransfer()
        Dim strError As String = dataTransfer.UploadFile(strFileFP, intNodeId, intProjectId)
        ' An upload failure is logged and nothing more, so the caller's loop and the later delete
        ' go on.
        If strError <> String.Empty Then ProcessError("Unable to upload file '" & strFileFP & "' : " & strError) : Exit Sub
    End Sub

    ''' <summary>
    ''' Backing field for the number of emails handled since the last daily reset, compared with
    ''' MaxEmailsToProcess in ProcessFolder.
    ''' </summary>
    Private _EmailLimitCounter As Integer

    Private Property EmailLimitCounter() As Integer
        Get
            Return _EmailLimitCounter
        End Get
        Set(value As Integer)
            _EmailLimitCounter = value
        End Set
    End Property
End Class
