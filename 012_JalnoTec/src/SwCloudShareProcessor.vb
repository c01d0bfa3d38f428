' Runs a polling service thread that keeps studio files in the VeltaLiaFiles table in step with
' cloud shares for each configured company connection. On each cycle of Execute, for every
' connection, folder shares are first turned into cloud folders and per-file share records. The
' account's cloud shares are then sorted into three passes: new shares to upload, files changed in
' the cloud to pull down, and files whose studio version moved ahead to push up. After that,
' pending invitations are mailed and expired shares are removed. Every file pass builds a
' VeltaLiaLaunchCommands, saves it as a .stcmd command file, runs the studio on a temp copy of the
' file, reports back to the cloud object and deletes both files. Errors come back through ByRef
' strings, are rethrown as exceptions and reported, mostly per item so the loop moves on.
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.Server
Imports Aldenor.Data
Imports System.Threading

Public Class SwCloudShareProcessor
	Inherits SwStudioServiceThread

#Region "Private Class 'StudioFileInfo'"
	''' <summary>
	''' Holds the current database version and last updater of one VeltaLiaFiles row.
	''' </summary>
	Private Class StudioFileInfo
		Public Property VersionNumber As Integer
		Public Property UserId As Integer
		''' <summary>
		''' A missing row throws here, which GetStudioFileInfo catches and turns into an error
		''' string instead of a half-filled object.
		''' </summary>
		Public Sub New(dr As DataRow)
			If dr Is Nothing Then
				Throw New ArgumentException("Parameter cannot be null", "dr")
			End If

			VersionNumber = SwDataRow.GetIntegerValue(dr, "VersionNumber", 0, 0)
			UserId = SwDataRow.GetIntegerValue(dr, "UpdatedBy", 0, 0)
		End Sub
	End Class
#End Region

	Public Sub New(studioService As AldenorWindowsService)
		MyBase.New(studioService)
	End Sub

	''' <summary>
	''' Returns Nothing with strError set on any failure, including a FileId with no row, so callers
	''' must test strError before using the result.
	''' </summary>
	Private Function GetStudioFileInfo(intFileId As Integer, connectionInfo As VeltaLiaCompanyConnectionInfo,
																		ByRef strError As String) As StudioFileInfo
		Try
			Dim strQuery As String = "SELECT VersionNumber, UpdatedBy" & vbCrLf &
																"FROM VeltaLiaFiles" & vbCrLf &
																"WHERE FileId = " & intFileId.ToString()

			Dim dr As DataRow = connectionInfo.SqlServerConnection.ExecuteDataRow(strQuery, strError)
			If Not String.IsNullOrEmpty(strError) Then Throw New ApplicationException(strError)

			Return New StudioFileInfo(dr)
		Catch ex As Exception
			strError = "Error while querying for studio version number: " & ex.Message
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Fills only the fields every launch shares; each caller then sets the cloud function,
	''' project, file, user and temp location for its own item.
	''' </summary>
	Private Function GetLaunchCommands(connectionInfo As VeltaLiaCompanyConnectionInfo) As VeltaLiaLaunchCommands
		Return New VeltaLiaLaunchCommands() With {
			.AccountNumber = connectionInfo.CustomerAccountNumber,
			.LaunchDebugger = StudioService.DebugStudio,
			.LaunchedByService = True,
			.CompanyConnectionInfo = connectionInfo
		}
	End Function

	''' <summary>
	''' Builds a fixed command-file path from the given name, for example "UploadNewFilesToCloud"
	''' gives TempFilePath &amp; "UploadNewFilesToCloud.stcmd". One path is reused for every item in
	''' a pass, so any leftover file is deleted first and each item's SaveToFile rewrites it.
	''' </summary>
	Private Function GetLaunchFilePath(strFileNameNoExt As String) As String
		Dim strLaunchFilePath As String = VeltaLiaGlobals.Current.TempFilePath(True)
		SwDirectory.DirectoryEnsureExists(strLaunchFilePath)
		strLaunchFilePath = strLaunchFilePath & strFileNameNoExt & ".stcmd"
		If SwFile.FileExists(strLaunchFilePath) Then SwFile.FileDelete(strLaunchFilePath, False, "")

		Return strLaunchFilePath
	End Function

	''' <summary>
	''' Keeps only the leaf name of the cloud file, so "docs\plan.txt" becomes "plan.txt" under
	''' CloudFileTempPath. A null, empty, "." or ".." name throws ArgumentException. Two items with
	''' the same leaf name share one temp path, which works only because items are processed one at
	''' a time and deleted in each Finally.
	''' </summary>
	Private Function GetTempFilePath(cloudFile As IVeltaLiaCloudFile) As String
		Dim strFileName As String = System.IO.Path.GetFileName(If(cloudFile.FileName, String.Empty))
		If String.IsNullOrEmpty(strFileName) OrElse strFileName = "." OrElse strFileName = ".." Then
			Throw New ArgumentException("Invalid cloud file name: " & cloudFile.FileName)
		End If

		SwDirectory.DirectoryEnsureExists(VeltaLiaGlobals.Current.CloudFileTempPath(True))
		Return VeltaLiaGlobals.Current.CloudFileTempPath(True) & strFileName
	End Function

	''' <summary>
	''' Each new share is handed to the studio with AddNewStudioFile, then the resulting temp file
	''' is uploaded under the sharing user and marked in sync. GetTempFilePath runs outside the
	''' per-item Try, so an invalid file name is caught by the outer handler and ends the whole
	''' pass.
	''' </summary>
	Private Sub UploadNewFilesToCloud(listNewlyAddedCloudFiles As IEnumerable(Of IVeltaLiaCloudFile), connectionInfo As VeltaLiaCompanyConnectionInfo)
		Try
			Dim strLaunchFilePath As String = GetLaunchFilePath("UploadNewFilesToCloud")

			'
			' Now that we have checked and added any new files to the
			' VeltaLiaFiles table...go send each one to the cloud
			'
			For Each item As IVeltaLiaCloudFile In listNewlyAddedCloudFiles
				Dim strError As String = String.Empty
				Dim strFilePath As String = GetTempFilePath(item)
				Dim launchCommands As VeltaLiaLaunchCommands = GetLaunchCommands(connectionInfo)
				launchCommands.FileTempLocation = strFilePath
				launchCommands.CloudFunction = VeltaLiaLaunchCommands.CloudFunctionType.AddNewStudioFile
				launchCommands.ProjectId = CInt(item.ProjectId)
				launchCommands.FileId = item.StudioFileId
				launchCommands.UserId = CInt(item.SharedByStudioUserId)
				Dim strSaveError As String = String.Empty
				' SaveToFile reports failure through strSaveError, and a non-empty value
				' skips this item.
				launchCommands.SaveToFile(strLaunchFilePath, strSaveError)
				If Not String.IsNullOrEmpty(strSaveError) Then
					ProcessException(New Exception(strSaveError))
					Continue For
				End If

				Try
					Dim strOutput As String = String.Empty
					' Each step runs only if the previous one left strError empty, so a file is
					' marked in sync only after both the studio run and the upload succeed.
					RunStudio(strLaunchFilePath, strOutput, strError, 0)
					If strError <> String.Empty Then
						Throw New ApplicationException(strError)
					End If

					item.UpdateFileInCloud(strFilePath, CInt(item.SharedByStudioUserId), strError)
					If strError <> String.Empty Then
						Throw New ApplicationException(strError)
					End If

					item.MarkCloudFileInSync(strError)
					If strError <> String.Empty Then
						Throw New ApplicationException(strError)
					End If
				Catch ex As Exception
					ProcessException(ex)
				Finally
					' The Finally clears both files whether the item succeeded or not, so the next
					' item starts with no stale command file.
					SwFile.FileDelete(strFilePath, False, "")
					SwFile.FileDelete(strLaunchFilePath, False, "")
				End Try
			Next
		Catch ex As Exception
			ProcessException(ex)
		End Try
	End Sub

	''' <summary>
	''' Cloud-side changes are downloaded first, then the studio applies them with
	''' ProcessFileChangeInCloud, and only then is the file marked in sync and its latest version
	''' attributed. A failed download skips the item before any command file is written.
	''' </summary>
	Private Sub ProcessFilesThatHaveBeenUpdatedInCloud(listUpdatedCloudFiles As IEnumerable(Of IVeltaLiaCloudFile),
																											connectionInfo As VeltaLiaCompanyConnectionInfo)
		Try
			Dim strLaunchFilePath As String = GetLaunchFilePath("ProcessCloudFileChange")

			For Each item As IVeltaLiaCloudFile In listUpdatedCloudFiles
				Dim strError As String = String.Empty
				Dim strFilePath As String = GetTempFilePath(item)
				item.DownloadCloudFile(strFilePath, strError)
				If strError <> String.Empty Then
					ProcessException(New Exception(strError))
					Continue For
				End If

				Dim launchCommands As VeltaLiaLaunchCommands = GetLaunchCommands(connectionInfo)
				launchCommands.FileTempLocation = strFilePath
				launchCommands.CloudFunction = VeltaLiaLaunchCommands.CloudFunctionType.ProcessFileChangeInCloud
				launchCommands.ProjectId = CInt(item.ProjectId)
				launchCommands.FileId = item.StudioFileId
				launchCommands.UserId = CInt(item.SharedByStudioUserId)
				Dim strSaveError As String = String.Empty
				launchCommands.SaveToFile(strLaunchFilePath, strSaveError)
				If strSaveError <> String.Empty Then
					ProcessException(New Exception(strSaveError))
					Continue For
				End If

				Try
					Dim strOutput As String = String.Empty
					RunStudio(strLaunchFilePath, strOutput, strError, 0)
					If strError <> String.Empty Then Throw New ApplicationException(strError)

					item.MarkCloudFileInSync(strError)
					If strError <> String.Empty Then Throw New ApplicationException(strError)

					item.SetLatestVersionModifiedBy(strError)
					If strError <> String.Empty Then Throw New ApplicationException(strError)
				Catch ex As Exception
					ProcessException(ex)
				Finally
					SwFile.FileDelete(strFilePath, False, "")
					SwFile.FileDelete(strLaunchFilePath, False, "")
				End Try
			Next
		Catch ex As Exception
			ProcessException(ex)
		End Try
	End Sub

	''' <summary>
	''' Pushes studio-side edits to the cloud when the VeltaLiaFiles version is newer than the
	''' version the share last saw. Unlike the other passes, the paths are rebuilt per item inside
	''' the per-item Try, so a bad file name skips only that item. They are declared outside the
	''' loop so the Finally can reach them.
	''' </summary>
	Private Sub ProcessFilesThatHaveChangedInStudio(listCloudShares As IEnumerable(Of IVeltaLiaCloudFile),
																									connectionInfo As VeltaLiaCompanyConnectionInfo)
		Dim strLaunchFilePath As String = String.Empty
		Dim strFilePath As String = String.Empty

		Try
			For Each item As IVeltaLiaCloudFile In listCloudShares
				Try
					Dim strError As String = String.Empty
					strLaunchFilePath = GetLaunchFilePath("ServerVersionChanged")
					strFilePath = GetTempFilePath(item)

					Dim studioFileInfo As StudioFileInfo = GetStudioFileInfo(item.StudioFileId, connectionInfo, strError)
					If Not String.IsNullOrEmpty(strError) Then Throw New ApplicationException(strError)

					' For example, a share at StudioVersionNumber 3 with VersionNumber 5 in
					' VeltaLiaFiles is re-exported and uploaded. Equal or higher numbers do
					' nothing, though the Finally still runs.
					If item.StudioVersionNumber < studioFileInfo.VersionNumber Then
						Dim launchCommands As VeltaLiaLaunchCommands = GetLaunchCommands(connectionInfo)
						launchCommands.ProjectId = CInt(item.ProjectId)
						launchCommands.FileId = item.StudioFileId
						launchCommands.UserId = studioFileInfo.UserId
						launchCommands.FileTempLocation = strFilePath
						launchCommands.CloudFunction = VeltaLiaLaunchCommands.CloudFunctionType.ProcessFileChangeInStudio
						launchCommands.SaveToFile(strLaunchFilePath, strError)
						If strError <> String.Empty Then Throw New ApplicationException(strError)

						Dim strOutput As String = String.Empty
						RunStudio(strLaunchFilePath, strOutput, strError, 0)
						If strError <> String.Empty Then Throw New ApplicationException(strError)

						' The upload is attributed to UpdatedBy from VeltaLiaFiles, the last studio
						' editor, not to the user who shared the file.
						item.UpdateFileInCloud(launchCommands.FileTempLocation, studioFileInfo.UserId, strError)
						If strError <> String.Empty Then Throw New ApplicationException(strError)

						item.MarkCloudFileInSync(strError)
						If strError <> String.Empty Then Throw New ApplicationException(strError)
					End If
				Catch ex As Exception
					ProcessException(ex)
				Finally
					SwFile.FileDelete(strFilePath, False, "")
					SwFile.FileDelete(strLaunchFilePath, False, "")
				End Try
			Next
		Catch ex As Exception
			ProcessException(ex)
		End Try
	End Sub

	''' <summary>
	''' Downloads each new cloud file, writes its metadata into the existing VeltaLiaFiles row, then
	''' has the studio take the file in with GetNewStudioFile. The row is attributed to the cloud's
	''' UpdatedBy user rather than the sharing user.
	''' </summary>
	Private Sub ProcessNewFilesFromCloud(listNewCloudFiles As IEnumerable(Of IVeltaLiaCloudFile), connectionInfo As VeltaLiaCompanyConnectionInfo)
		Try
			Dim strLaunchFilePath As String = GetLaunchFilePath("ProcessCloudFileChange")
			For Each item As IVeltaLiaCloudFile In listNewCloudFiles
				Dim strError As String = String.Empty
				Dim strFilePath As String = GetTempFilePath(item)
				item.DownloadCloudFile(strFilePath, strError)
				If Not String.IsNullOrEmpty(strError) Then
					ProcessException(New Exception(strError))
					Continue For
				End If

				' The size comes from the downloaded copy, so it is read after DownloadCloudFile
				' succeeds.
				Dim fileSize As Long = SwFile.FileSize(strFilePath)

				Dim strQuery As String = String.Format("Update VeltaLiaFiles SET {0}", vbCrLf)
				strQuery &= String.Format("ProjectId = {0},{1}", item.ProjectId, vbCrLf)
				' A null name is stored as empty, and single quotes are doubled so a name such as
				' O'Neil stays inside the SQL literal.
				strQuery &= String.Format("FileName = '{0}',{1}", If(item.FileName, String.Empty).Replace("'", "''"), vbCrLf)
				strQuery &= String.Format("LastUpdated = '{0}',{1}", Now(), vbCrLf)
				strQuery &= String.Format("Status = 'Normal',{0}", vbCrLf)
				strQuery &= String.Format("VersionNumber = {0},{1}", item.StudioVersionNumber, vbCrLf)
				strQuery &= String.Format("IsVersioned = 1,{0}", vbCrLf)
				strQuery &= String.Format("UpdatedBy = {0},{1}", item.UpdatedByStudioUserId, vbCrLf)
				strQuery &= String.Format("FileSize = {0},{1}", fileSize, vbCrLf)
				strQuery &= String.Format("LastModifiedDate = '{0}'", Now)
				strQuery &= String.Format("WHERE FileId = {0}", item.StudioFileId)

				connectionInfo.SqlServerConnection.ExecuteNonQuery(strQuery, strError)
				' An update failure is only reported, and the studio launch below still goes ahead
				' for this item.
				If Not strError = String.Empty Then ProcessException(New Exception(strError))

				Dim launchCommands As VeltaLiaLaunchCommands = GetLaunchCommands(connectionInfo)
				launchCommands.FileTempLocation = strFilePath
				launchCommands.CloudFunction = VeltaLiaLaunchCommands.CloudFunctionType.GetNewStudioFile
				launchCommands.ProjectId = CInt(item.ProjectId)
				launchCommands.FileId = item.StudioFileId
				launchCommands.UserId = CInt(item.UpdatedByStudioUserId)
				Dim strSaveError As String = String.Empty
				launchCommands.SaveToFile(strLaunchFilePath, strSaveError)
				If Not String.IsNullOrEmpty(strSaveError) Then
					ProcessException(New Exception(strSaveError))
					Continue For
				End If

				Try
					Dim strOutput As String = String.Empty
					RunStudio(strLaunchFilePath, strOutput, strError, 0)
					If Not strError = String.Empty Then Throw New ApplicationException(strError)

					item.MarkCloudFileInSync(strError)
					If Not strError = String.Empty Then Throw New ApplicationException(strError)
				Catch ex As Exception
					ProcessException(ex)
				Finally
					SwFile.FileDelete(strFilePath, False, "")
					SwFile.FileDelete(strLaunchFilePath, False, "")
				End Try
			Next
		Catch ex As Exception
			ProcessException(ex)
		End Try
	End Sub

	''' <summary>
	''' The shares are fetched once and filtered three times in a fixed order: upload, then cloud
	''' changes, then studio changes. A new share that was not updated in the cloud also reaches the
	''' third pass, which acts only if the studio version is ahead.
	''' </summary>
	Private Sub SynchronizeFilesWithBox(connectionInfo As VeltaLiaCompanyConnectionInfo, cloudAccount As IVeltaLiaCloudAccountServiceInterface)
		Try
			Dim strError As String = String.Empty
			'
			' Launch a new instance of Qt for each file that has
			' been added to the cloud so Qt can get the fileID and
			' add the file to VeltaLiaFiles
			'
			Dim listCloudShares As IEnumerable(Of IVeltaLiaCloudFile) = cloudAccount.GetCloudShares(strError)
			If strError <> String.Empty Then Throw New ApplicationException(strError)

			UploadNewFilesToCloud(listCloudShares.Where(Function(cf) cf.NewCloudShare = True), connectionInfo)

			ProcessFilesThatHaveBeenUpdatedInCloud(listCloudShares.Where(Function(cf) cf.WasUpdatedInCloud = True), connectionInfo)

			ProcessFilesThatHaveChangedInStudio(listCloudShares.Where(Function(cf) cf.WasUpdatedInCloud = False), connectionInfo)
		Catch ex As Exception
			ProcessException(ex)
		End Try
	End Sub

	''' <summary>
	''' A failure to list invitations is thrown to the caller rather than caught here.
	''' Per-invitation failures are only logged with the invitation's description, and that
	''' invitation is not marked processed.
	''' </summary>
	Private Sub SendCloudShareInvitations(cloudAccount As IVeltaLiaCloudAccountServiceInterface)
		Dim strError As String = String.Empty
		Dim listCloudInvitations As IEnumerable(Of IVeltaLiaCloudShareInvitation) = cloudAccount.GetCloudShareInvitations(strError)
		If strError <> String.Empty Then Throw New ApplicationException(strError)

		If listCloudInvitations IsNot Nothing Then
			Dim strSubjectLine As String = StudioService.ServiceSettings.CloudInvitationSubjectLine
			For Each invitation As IVeltaLiaCloudShareInvitation In listCloudInvitations
				Try
					Dim strUrl As String = invitation.FileUrl
					' An invitation without a URL is completed through EnsureInvitationUrl before
					' the mail is built.
					If strUrl Is Nothing Then
						' Retrieve the file info
						Dim cloudFileManager As New VeltaLiaCloudFileManager(VeltaLiaDatabase.GetConnection(), True)
						cloudAccount.EnsureInvitationUrl(invitation)
						strUrl = invitation.FileUrl
					End If

					' Line breaks in the configured body become <br /> because the message is sent
					' as HTML with the link appended after the text.
					Dim strMessage As String = StudioService.ServiceSettings.CloudInvitationBody.Replace(vbCrLf, "<br />")
					Dim strLink As String = "<br />" & String.Format("<a href='{0}'>{1}</a>", strUrl, strUrl)
					Dim strBody As String = "<body><div>" & strMessage & strLink & "</div></body>"

					Dim strResult As String = String.Empty
					StudioService.ServiceSettings.SmtpServer.SendMail(StudioService.ServiceSettings.CloudInvitationFromAddress,
																														invitation.EmailAddress, String.Empty,
																														strSubjectLine, strBody,
																														True, Nothing,
																														strResult)
					If strResult <> String.Empty Then Throw New ApplicationException(strResult)

					' Marking comes after a successful send, so a mail failure leaves the
					' invitation unprocessed.
					invitation.MarkAsProcessed(strResult)
					If strResult <> String.Empty Then Throw New ApplicationException(strResult)
				Catch ex As Exception
					LogEntry("Error sharing invitation " & invitation.Description)
				End Try
			Next
		End If
	End Sub

	''' <summary>
	''' Loops until stopped, running one full sync for every configured connection and then waiting
	''' out the polling interval. Any exception inside a cycle is logged, and the remaining
	''' connections for that cycle are skipped.
	''' </summary>
	Protected Overrides Sub Execute()
		Try
			While Not Stopped
				Try
					Dim strErrorMessage As String = String.Empty
					For Each connectionInfo As VeltaLiaCompanyConnectionInfo In StudioService.ServiceSettings.CloudConnectionSettingsList
						Dim cloudAccount As VeltaLiaCloudFileManager = _
									New VeltaLiaCloudFileManager(connectionInfo.SqlServerConnection, False)
						If cloudAccount Is Nothing Then Continue For

						' Runs before SynchronizeFilesWithBox, so share records added for folder
						' contents already exist when the cloud shares are listed.
						SyncSharedFolders(connectionInfo, cloudAccount)

						SynchronizeFilesWithBox(connectionInfo, cloudAccount)

						SendCloudShareInvitations(cloudAccount)

						'
						' Remove any expired cloud shares. We don't wait for the cloud
						' share remove system message to do this since the cloud
						' library ensures that only one instance of Qt is running
						' at a time. The users that are waiting for a cloud checkout
						' at the time share will not receive the cloud share removed
						' system message since their Qt instances aren't running.
						'
						cloudAccount.RemoveAllExpiredFromCloud(strErrorMessage)
						If Not String.IsNullOrEmpty(strErrorMessage) Then
							ProcessException(New ApplicationException("An Error occurred while removing expired shares from the cloud: " & strErrorMessage))
							' Reset so the next connection's call starts with an empty error
							' string and an old message is not reported again.
							strErrorMessage = String.Empty
						End If

						' Reached only when every step above for this connection returned without
						' throwing.
						connectionInfo.UpdateQtConstantsForServicePing()
					Next
				Catch ex As Exception
					LogEntry(ex.Message)
				End Try

				Dim handleArray() As WaitHandle = {StopEvent, PauseEvent}

				' CloudPollingInterval is in minutes, so 5 gives a 300000 ms wait. Index 0 (stop)
				' or a timeout falls through to re-test Stopped. Index 1 (pause) blocks until stop
				' or continue, and ContinueEvent is reset so the next pause blocks again.
				If WaitHandle.WaitAny(handleArray, StudioService.ServiceSettings.CloudPollingInterval * 60000) = 1 Then
					Dim handleArray2() As WaitHandle = {StopEvent, ContinueEvent}
					If WaitHandle.WaitAny(handleArray2) = 1 Then ContinueEvent.Reset()
				End If
			End While
		Catch ex As Exception
			ProcessException(ex)
		End Try
	End Sub

	''' <summary>
	''' Creates cloud folders for new folder shares. Then, for every folder share, new or old, it
	''' finds Normal files in the share's node and project that have no active cloud share
	''' (ShareRemoved IS NULL) and adds a share record attributed to the folder's SharedBy user.
	''' </summary>
	Private Sub SyncSharedFolders(connectionInfo As VeltaLiaCompanyConnectionInfo, cloudAccount As VeltaLiaCloudFileManager)
		Dim strError As String = String.Empty

		Try
			Dim cloudFolderShares As IEnumerable(Of IVeltaLiaFolderShare) = cloudAccount.GetFolderShares(strError)
			If Not String.IsNullOrEmpty(strError) Then Throw New ApplicationException(strError)

			' Each folder is created in its own Try so one failure does not stop the rest or the
			' file scan below.
			For Each folderShare As IVeltaLiaFolderShare In cloudFolderShares.Where(Function(f) f.NewFolderShare = True)
				strError = String.Empty

				Try
					folderShare.CreateFolderInCloud(strError)
					If Not String.IsNullOrEmpty(strError) Then Throw New ApplicationException(strError)
				Catch ex As Exception
					ProcessException(ex)
				End Try
			Next

			' All folder shares are scanned, not only new ones, so files added later to an already
			' shared folder also get share records.
			For Each folderShare As IVeltaLiaFolderShare In cloudFolderShares
				strError = String.Empty
				Dim strQuery As String = "SELECT f.*" & vbCrLf &
																 "FROM VeltaLiaFiles f" & vbCrLf &
																 "WHERE f.NodeId = " & folderShare.NodeId.ToString() & vbCrLf &
																 "AND f.ProjectId = " & folderShare.ProjectId.ToString() & vbCrLf &
																 "AND f.Status = 'Normal'" & vbCrLf &
																 "AND NOT EXISTS (" & vbCrLf &
																 vbTab & "SELECT 1" & vbCrLf &
																 vbTab & "FROM VeltaLiaCloudShares cs" & vbCrLf &
																 vbTab & "WHERE cs.fileId = f.fileId" & vbCrLf &
																 vbTab & "AND ShareRemoved IS NULL" & vbCrLf &
																 ")"

				Try
					Dim dt As DataTable = connectionInfo.SqlServerConnection.ExecuteDataTable(strQuery, strError)
					If Not String.IsNullOrEmpty(strError) Then Throw New ApplicationException(strError)

					For Each dr As DataRow In dt.Rows
						strError = String.Empty

						Try
							' Each row gets its own Try, so one failed insert still lets the other
							' files in the folder be shared.
							cloudAccount.AddNewCloudShareRecord(dr, folderShare.SharedBy, strError)
							If Not String.IsNullOrEmpty(strError) Then Throw New ApplicationException(strError)
						Catch ex As Exception
							ProcessException(ex)
						End Try
					Next
				Catch ex As Exception
					ProcessException(ex)
				End Try
			Next

		Catch ex As Exception
			ProcessException(ex)
		End Try
	End Sub

	''' <summary>
	''' The name this worker reports for its thread.
	''' </summary>
	Protected Overrides ReadOnly Property ThreadName As String
		Get
			Return "Cloud Share Processor"
		End Get
	End Property
End Class
