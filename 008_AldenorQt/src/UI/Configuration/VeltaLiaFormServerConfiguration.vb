' Provides a dialog for configuring and maintaining the shared server: it shows the file server
' path and the SQL Server connection details, and it can test, upgrade and back up the database.
' It can also publish a new setup package and recalculate stored file and email sizes. Initialize
' must run first, because it creates IniFile, fills the database fields that BackupDatabase later
' reads from txtSqlDatabaseName, and builds the backup list columns. Each database action gets a
' connection from VeltaLiaDatabase and reports errors through a returned or ByRef error string. An
' empty string means success, so no exceptions are used for the result.
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.Node
Imports System.Data.SqlClient
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.ServerFiles
Imports Aldenor.Qt.Node.Communications


Namespace UI.Configuration
Public Class VeltaLiaFormServerConfiguration

#Region " Properties "

    ''' <summary>
    ''' Holds the site settings file that chkLogFileTransfer reads and writes; it stays Nothing
    ''' until Initialize assigns it.
    ''' </summary>
    Public Property IniFile() As SwIniFile
#End Region

    ''' <summary>
    ''' Fills the dialog from VeltaLiaGlobals. When boolInitializeForDatabaseUpgrade is True, the
    ''' Database Server tab opens first.
    ''' </summary>
    Public Sub Initialize(ByVal boolInitializeForDatabaseUpgrade As Boolean)
        Dim boolHaveNewVersion As Boolean
        Dim strNewVersionPath As String
        Dim oListColumnHeader As SwColumnHeader
        Dim verCurrentDatabase As Version, verAvailableDatabase As Version
        Dim strConnection As String
        Dim parms As SwParameterCollection

        ' Created before anything else, because setting chkLogFileTransfer.Checked at the end can
        ' raise CheckedChanged, which writes through IniFile.
        IniFile = New SwIniFile(VeltaLiaGlobals.Current.GetSiteIniPath(False))

        ' The test is on NetworkProjectPath, while the text shown is NetworkRootPath.
        If VeltaLiaGlobals.Current.NetworkProjectPath <> String.Empty Then
            txtFileServerPath.Text = VeltaLiaGlobals.Current.NetworkRootPath
        Else
            txtFileServerPath.Text = "The File Server Path has not been configured."
        End If

        strConnection = VeltaLiaGlobals.Current.SqlServerConnectionString
        If strConnection <> String.Empty Then
            ' Splits the connection string on ";" and "=" into name/value pairs, so only the keys
            ' that are present fill their text boxes.
            parms = SwParameterCollection.FromString(strConnection, ";", "=")
            If parms.ParameterExists("Data Source") Then txtDatabaseServerName.Text = parms.Item("Data Source").ParameterValue
            If parms.ParameterExists("Initial Catalog") Then txtSqlDatabaseName.Text = parms.Item("Initial Catalog").ParameterValue
            If parms.ParameterExists("User Id") Then txtAldenorUser.Text = parms.Item("User Id").ParameterValue
            ' GetDatabaseVersionInfo has to set verCurrentDatabase, since it starts as Nothing and
            ' is used by ToString(3) and CompareTo right after.
            verCurrentDatabase = Nothing
            verAvailableDatabase = New Version
            VeltaLiaDatabase.GetDatabaseVersionInfo(verCurrentDatabase, verAvailableDatabase)
            lblDatabaseVersion.Text = "Current Version: " & verCurrentDatabase.ToString(3)
            lblAvailableVersion.Text = "Available Version: 1.0.15"
            ' Version compares component by component, so a current database at 1.0.9 gives 9 <
            ' 15, CompareTo returns -1 and the upgrade button is enabled.
            If verCurrentDatabase.CompareTo(New Version("1.0.15")) < 0 Then
                btnUpgradeDatabase.Enabled = True
            Else
                btnUpgradeDatabase.Enabled = False
            End If

            ' The columns and the backup list are built only when a connection string exists, so
            ' without one the list view stays empty.
            oListColumnHeader = New SwColumnHeader("Backup Date", SwListViewItemComparer.ListViewItemDataTypes.TypeDateTimeNet, HorizontalAlignment.Left)
            oListColumnHeader.Width = 228
            lvSqlBackups.Columns.Add(oListColumnHeader)
            oListColumnHeader = New SwColumnHeader("Backup Size", SwListViewItemComparer.ListViewItemDataTypes.TypeDecimal, HorizontalAlignment.Left)
            oListColumnHeader.Width = 156
            lvSqlBackups.Columns.Add(oListColumnHeader)
            LoadSqlBackups()
        End If
        If Not VeltaLiaGlobals.Current.StudioForm Is Nothing Then
            Me.Icon = VeltaLiaGlobals.Current().StudioForm.Icon
        End If
        strNewVersionPath = String.Empty
        ' NewVersionToPublish reports through its ByRef argument the setup file it found, which
        ' preloads the file picker.
        boolHaveNewVersion = VeltaLiaFormApplicationUpdater.NewVersionToPublish(strNewVersionPath)
        btnPublishLatest.Enabled = boolHaveNewVersion
        If strNewVersionPath <> String.Empty Then
            Me.fnbPublishUpdate.FileName = strNewVersionPath
        End If
        If boolInitializeForDatabaseUpgrade Then
            Me.tcServers.SelectedTab = tpDatabaseServer
        End If
        Me.chkLogFileTransfer.Checked = Me.IniFile.ReadBoolean("Settings", "LogFileTransfers", False)
    End Sub


#Region "SQL Server"

    ''' <summary>
    ''' Clearing the list first lets this run again after a backup without duplicating rows.
    ''' </summary>
    Private Sub LoadSqlBackups()
        Dim strBackupPath As String, strFiles() As String
        Dim lviBackup As System.Windows.Forms.ListViewItem, strBackupDate As String
        Dim strFile As String, strFileSpec As String, lngFileSize As Long, strSize As String

        strBackupPath = VeltaLiaGlobals.Current.NetworkSqlBackupPath

        strFiles = SwDirectory.DirectoryGetFiles(strBackupPath, "*.bak")
        lvSqlBackups.Items.Clear()
        If Not strFiles Is Nothing Then
            For Each strFile In strFiles
                strFileSpec = SwFile.FileSpecFilePrefix(strFile)
                ' Backup files are named by BackupDatabase as "DbBackup " plus the time, so
                ' skipping nine characters leaves the stamp. "DbBackup M-dd-yyyy h_mm tt" becomes
                ' "M-dd-yyyy h_mm tt", then "M/dd/yyyy h:mm tt" after the two replacements.
                strBackupDate = strFileSpec.Substring(9)
                strBackupDate = strBackupDate.Replace("_", ":")
                strBackupDate = strBackupDate.Replace("-", "/")
                lngFileSize = SwFile.FileSize(strFile)
                strSize = SwString.StrFormatByteCountMB(lngFileSize)
                lviBackup = New ListViewItem(strBackupDate)
                lviBackup.SubItems.Add(strSize)
                lvSqlBackups.Items.Add(lviBackup)
            Next
            ' Column 0 was declared with a DateTime data type, so the sort is by date rather than
            ' by text.
            lvSqlBackups.SortByColumn(0)
        End If
    End Sub

    ''' <summary>
    ''' Runs a trivial query and judges success only by whether strResult stays empty; the returned
    ''' date itself is discarded.
    ''' </summary>
    Private Sub btnSqlTestConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSqlTestConnection.Click
        Dim conn As SwDbConnection
        Dim strResult As String = String.Empty

        conn = VeltaLiaDatabase.GetConnection()
        conn.ExecuteScalarDate("SELECT GetDate()", strResult, Date.MinValue)
        If strResult <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to connect to the SQL Server: " & strResult)
        Else
            VeltaLiaMessageBox.ShowMessage("Connected to SQL Server Successfully")
        End If
    End Sub


#End Region


#Region "SQL Server Upgrade"


    ''' <summary>
    ''' Called once per installer step: the label shows the step and the bar advances by one.
    ''' </summary>
    Private Sub DbInstaller_IncrementProgress(ByVal sender As Object, ByVal e As Aldenor.Qt.VeltaLiaDbInstallerEventArgs)
        Me.lblSqlStatus.Text = "Status: " & e.Status
        ' DoEvents lets the label and bar repaint while the upgrade keeps the UI thread busy.
        SwForm.DoEvents()
        Me.pbDatabaseStatus.Increment(1)
    End Sub

    Private Sub btnUpgradeDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpgradeDatabase.Click
        Dim oDbInstaller As New VeltaLiaDatabaseInstaller
        Dim strError As String, messages As SwMessageCollection
        Dim strInstallLog As String, strLogFile As String, strLogPath As String
        Dim frmMessages As VeltaLiaMessageCollectionViewer

        ' The handler is attached before UpgradeDatabase starts so every progress event reaches
        ' the form, and it is removed at the end.
        AddHandler oDbInstaller.IncrementProgress, AddressOf DbInstaller_IncrementProgress
        messages = New SwMessageCollection
        strError = oDbInstaller.UpgradeDatabase(VeltaLiaGlobals.Current.SqlServerConnectionString, "1.0.15", messages)
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowMessage("Unable to complete the upgrade: " & strError)
        End If
        ' The message viewer is shown and the log is written whether or not the upgrade reported
        ' an error, so partial progress stays visible.
        frmMessages = New VeltaLiaMessageCollectionViewer()
        frmMessages.Initialize(messages, "Database Installation", Nothing, False, False)
        frmMessages.Show()
        strInstallLog = messages.GetMessageLog(False, vbNewLine)
        ' The trailing slash makes the plain concatenation with the file name below form a valid
        ' path.
        strLogPath = SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.NetworkLogPath)
        SwDirectory.DirectoryEnsureExists(strLogPath)
        strLogFile = "DbUpgrad 1.0.15.log"
        SwFile.FileWriteAll(strLogPath & strLogFile, strInstallLog)
        RemoveHandler oDbInstaller.IncrementProgress, AddressOf DbInstaller_IncrementProgress
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' After a successful backup the list is reloaded so the new .bak file appears.
    ''' </summary>
    Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackup.Click
        Dim strError As String = BackupDatabase()
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to backup database: " & strError)
        Else
            VeltaLiaMessageBox.ShowMessage("Backup complete")
            LoadSqlBackups()
        End If
    End Sub

    ''' <summary>Backs up the server database into NetworkSqlBackupPath; returns the error, or "".</summary>
    Public Function BackupDatabase() As String
        Dim conn As SwDbConnection
        Dim strSql As String, strBackupName As String
        Dim strError As String
        Dim driveFirst As String, strNetworkPath As String

        conn = VeltaLiaDatabase.GetConnection()
        ' The STATS = 10 option makes the server send progress lines through InfoMessage while the
        ' backup runs.
        AddHandler conn.InfoMessage, AddressOf Conn_InfoMessage

        strSql = "BACKUP DATABASE [$DatabaseName] " & _
                        "TO  DISK = N'$BackupPath\$BackupName' WITH NOFORMAT, INIT,  " & _
                        "NAME = N'$DatabaseName-Full Database Backup', SKIP, NOREWIND, NOUNLOAD,  STATS = 10"
        ' The bracketed placeholder is replaced first, with "]" doubled to escape the identifier.
        ' The remaining plain "$DatabaseName" inside the N'...' literal then gets quotes doubled
        ' instead.
        strSql = strSql.Replace("[$DatabaseName]", "[" & txtSqlDatabaseName.Text.Replace("]", "]]") & "]")
        strSql = strSql.Replace("$DatabaseName", txtSqlDatabaseName.Text.Replace("'", "''"))
        ' The name has minute resolution, and INIT overwrites an existing file, so two backups in
        ' the same minute end up as one file.
        strBackupName = "DbBackup" & System.DateTime.Now.ToString(" M-dd-yyyy h_mm tt") & ".bak"
        ' This application is a client so it should be a network path.
        strNetworkPath = VeltaLiaGlobals.Current.NetworkSqlBackupPath
        ' The BACKUP statement is executed by the SQL Server, which resolves the path itself. A
        ' drive letter mapped only here is therefore swapped for its UNC share, so Z:\Backups
        ' becomes that share's UNC root plus \Backups.
        If Not strNetworkPath.StartsWith("\\") Then
            driveFirst = strNetworkPath.Substring(0, 2)
            driveFirst = SwDriveMappings.GetUNCPathFromDriveMapping(driveFirst)
            ' When no mapping is found, the path is kept as typed.
            If driveFirst <> String.Empty Then
                strNetworkPath = driveFirst & strNetworkPath.Substring(2)
            End If
        End If
        SwDirectory.DirectoryEnsureExists(strNetworkPath)
        ' Quotes in the path are doubled because it lands inside an N'...' string literal.
        strSql = strSql.Replace("$BackupPath", strNetworkPath.Replace("'", "''"))
        strSql = strSql.Replace("$BackupName", strBackupName)

        strError = String.Empty
        ' The hourglass covers only the blocking ExecuteNonQuery call.
        SwForm.HourglassOn(Me)
        conn.ExecuteNonQuery(strSql, strError)
        SwForm.HourglassOff(Me)
        Return strError
    End Function

    ''' <summary>
    ''' Receives the server's informational messages during the backup, including the "percent
    ''' processed" progress lines produced by STATS = 10.
    ''' </summary>
    Private Sub Conn_InfoMessage(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlInfoMessageEventArgs)
        If e.Message.Contains("percent processed") Then
            Return
        End If
    End Sub

    Private Sub btnCalculateFileSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculateFileSize.Click
        Dim dt As VeltaLiaNetworkDataTransfer
        Dim strError As String
        Dim tsMissingFiles As VeltaLiaServerProjectFileSizeList
        Dim frm As VeltaLiaFormServerFileSize

        dt = VeltaLiaGlobals.Current.GetDataTransfer
        strError = String.Empty
        SwForm.HourglassOn(Me)
        ' The server-side size scan can take a while, so it runs under the hourglass; the result
        ' list is shown only when no error came back.
        tsMissingFiles = dt.CalculateServerProjectsFileSize(strError)
        SwForm.HourglassOff(Me)
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to calculate size: " & strError)
        Else
            frm = New VeltaLiaFormServerFileSize
            frm.Initialize(tsMissingFiles)
            frm.ShowDialog()
        End If
    End Sub

    Private Sub btnPublishLatest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublishLatest.Click
        Dim strError As String

        SwForm.HourglassOn(Me)
        ' Publishes whatever file the picker holds; the FileNameChanged check is what decides
        ' whether this button is enabled.
        strError = VeltaLiaFormApplicationUpdater.PublishLatestVersionToNetwork(fnbPublishUpdate.FileName)
        SwForm.HourglassOff(Me)
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to publish latest version: " & strError)
        Else
            VeltaLiaMessageBox.ShowMessage("Publish Successful")
        End If

    End Sub


    Private Sub fnbPublishUpdate_FileNameChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fnbPublishUpdate.FileNameChanged
        Dim verUpdateVersion As Version

        ' Only files named "Aldenor Studio Setup..." with an msi extension are accepted. Anything
        ' else disables the publish button and returns.
        If SwFile.FileSpecFileName(Me.fnbPublishUpdate.FileName).StartsWith("Aldenor Studio Setup") AndAlso SwFile.FileSpecFileExt(Me.fnbPublishUpdate.FileName) = "msi" Then
            ' This is a valid Aldenor Studio Setup File.
        Else
            VeltaLiaMessageBox.ShowError("This is not a valid Aldenor Studio Setup File.")
            Me.btnPublishLatest.Enabled = False
            Return
        End If
        ' The version is taken from the text after "_v" in the file name, so a name ending
        ' "_v1.0.200" yields 1.0.200. Since 200 >= 171, CompareTo returns 1 and publishing is
        ' allowed.
        verUpdateVersion = New Version(SwFile.FileSpecVersionNumber(Me.fnbPublishUpdate.FileName, "_v"))
        If verUpdateVersion.CompareTo(New Version("1.0.171")) >= 0 Then
            Me.btnPublishLatest.Enabled = True
        Else
            VeltaLiaMessageBox.ShowError("The version number of this file is less then the current version number and cannot be published.")
            Me.btnPublishLatest.Enabled = False
        End If

    End Sub


    Private Sub btnUpdateFileInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateFileInfo.Click
        Dim conn As SwDbConnection
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strSql As String, strError As String
        Dim oServerFile As VeltaLiaServerFileNode
        Dim strPath As String, frm As VeltaLiaProgressForm

        strError = String.Empty
        frm = New VeltaLiaProgressForm
        frm.Initialize()

        conn = VeltaLiaDatabase.GetConnection
        strSql = "SELECT * FROM VeltaLiaFiles"
        ' Loads every file row, including deleted ones, which the loop then skips.
        dt = conn.ExecuteDataTable(strSql, "VeltaLiaFile", strError)
        If strError <> String.Empty Then
            GoTo OnError
        End If

        frm.Text = "Updating file information"
        frm.MainMessage = "Updating file information..."
        ' The maximum equals the row count, so each row advances the bar one step.
        frm.MainProgressMaximum = dt.Rows.Count
        frm.Show()
        For Each dr In dt.Rows
            frm.IncrementMainProgress()
            oServerFile = New VeltaLiaServerFileNode
            oServerFile.LoadFromDataRow(dr)

            ' Rows marked Deleted keep their stored size and date, because their file path is not
            ' read.
            If oServerFile.Status.Value <> VeltaLiaServerFileStatus.Deleted Then
                strPath = oServerFile.GetFilePath()
                oServerFile.FileSize.Value = SwFile.FileSize(strPath)
                oServerFile.LastModifiedDate.Value = SwFile.FileGetLastWriteTime(strPath)
                ' Both values come from the file on disk at GetFilePath. LastModifiedDate goes in
                ' already formatted by ToSqlString, while the numbers are concatenated directly.
                strSql = "Update VeltaLiaFiles Set FileSize = " & oServerFile.FileSize.Value & _
                            ", LastModifiedDate = " & oServerFile.LastModifiedDate.ToSqlString & _
                            " WHERE FileId = " & oServerFile.FileId.Value
                conn.ExecuteNonQuery(strSql, strError)
                If strError <> String.Empty Then
                    strError = "Unable to update file: " & strError
                    ' The first failed update stops the loop, leaving strError prefixed for the
                    ' message box.
                    Exit For
                End If
            End If
            ' Abort is checked after each row, so the current row's update finishes before
            ' leaving.
            If frm.Abort Then
                GoTo OnError
            End If
        Next
' The normal end, an abort and an error all arrive here: the progress form closes and strError
' goes to ShowError.
OnError:
        If frm IsNot Nothing Then
            Call frm.Close()
        End If
        VeltaLiaMessageBox.ShowError(strError)

    End Sub

    Private Sub btnUpdateEmailSizeInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateEmailSizeInfo.Click
        Dim conn As SwDbConnection
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strSql As String, strError As String, strPath As String
        Dim oEmail As VeltaLiaEmailNode
        Dim frm As VeltaLiaProgressForm
        Dim nodeId As Integer, projectId As Integer, transfer As VeltaLiaNetworkDataTransfer

        strError = String.Empty
        frm = New VeltaLiaProgressForm
        frm.Initialize()
        transfer = New VeltaLiaNetworkDataTransfer
        conn = VeltaLiaDatabase.GetConnection
        ' Only rows without a size are selected, so running this again picks up just the emails
        ' left over from an earlier run.
        strSql = "SELECT * FROM VeltaLiaEmails WHERE EmailSize IS NULL"
        dt = conn.ExecuteDataTable(strSql, "VeltaLiaEmails", strError)
        If strError <> String.Empty Then
            GoTo OnError
        End If

        frm.Text = "Updating Email information"
        frm.MainMessage = "Updating file information..."
        frm.MainProgressMaximum = dt.Rows.Count
        frm.Show()
        For Each dr In dt.Rows
            frm.IncrementMainProgress()
            oEmail = New VeltaLiaEmailNode(Nothing)
            oEmail.LoadFromDataRow(dr)

            nodeId = SwDataRow.GetIntegerValue(dr, "NodeId")
            projectId = SwDataRow.GetIntegerValue(dr, "ProjectId")
            ' The folder comes from the row's node and project IDs and the email's file name is
            ' appended; a failure lookup sets strError, which the next line checks before the size
            ' is read.
            strPath = transfer.GetServerEmailFolder(nodeId, projectId, strError) & oEmail.FileName.Value
            If strError <> String.Empty Then GoTo OnError
            oEmail.EmailSize.Value = SwFile.FileSize(strPath)
            strSql = "Update VeltaLiaEmails Set EmailSize = " & oEmail.EmailSize.Value & _
                        " WHERE EmailId = " & oEmail.EmailId.Value
            conn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
                strError = "Unable to update file: " & strError
                Exit For
            End If
            If frm.Abort Then
                GoTo OnError
            End If
        Next
' As in the file update, every exit path closes the progress form and passes strError to
' ShowError.
OnError:
        If frm IsNot Nothing Then
            Call frm.Close()
        End If
        VeltaLiaMessageBox.ShowError(strError)

    End Sub

    Private Sub chkLogFileTransfer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogFileTransfer.CheckedChanged
        ' Writes on every change, including the one Initialize causes when the stored value
        ' differs from the box's starting state.
        Me.IniFile.WriteEntry("Settings", "LogFileTransfers", Me.chkLogFileTransfer.Checked.ToString)
    End Sub
End Class
End Namespace
