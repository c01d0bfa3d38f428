' Restores project and node files from a folder of backup snapshots into the local project cache,
' and records in the database which snapshot each file came from. A Start click lists the
' subfolders of the chosen folder, optionally clears earlier restore markers, then walks each
' project with no Status. For each project it walks the snapshots in listing order, copying the
' project file and any node file whose write time is newer than the copy already restored. The
' Abort flag, set by Cancel, is polled between projects, snapshots, nodes and files. A separate
' button writes the recorded restore state of every file to a CSV.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Public Class frmEmergencyRecover
  ''' <summary>
  ''' Set by Initialize and used by every query, so Initialize must run before any button is
  ''' clicked.
  ''' </summary>
  Public Connection As SwDbConnection
  ''' <summary>
  ''' Set only by the Cancel button; the processing loops can see it because DoEvents lets the click
  ''' be handled mid-run.
  ''' </summary>
  Public Abort As Boolean
  Public RecoveryFolder As String
  ''' <summary>
  ''' Captured once per Start click; ProcessProject looks for project folders named like "Name {Id}"
  ''' inside the first inner folder of each entry.
  ''' </summary>
  Public RecoveryFolders() As String

  Public Sub Initialize()
    VeltaLiaGlobals.SetFormIconToStudioIcon(Me)
    Connection = VeltaLiaDatabase.GetConnection()
  End Sub

  Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnStart.Click
    ' Without a folder there is nothing to scan, so the run stops before touching the database.
    If fnbRecoveryFolder.FolderName = String.Empty Then
      VeltaLiaMessageBox.ShowError("Please specify a folder to recover the data from.", "", False, "")
      Return
    End If

    Dim strError As String = String.Empty

    ' Set globals
    Me.Abort = False
    Me.RecoveryFolder = fnbRecoveryFolder.FolderName
    Me.RecoveryFolders = SwDirectory.DirectoryGetDirectories(Me.RecoveryFolder)

    ' Reset recovery fields if necessary
    If chkStartFromBeginning.Checked AndAlso strError = String.Empty Then
      strError = ResetRecoveryFields()
    End If

    ' Process Projects
    If strError = String.Empty Then
      strError = ProcessProjects()
    End If

    If strError <> String.Empty Then
      VeltaLiaMessageBox.ShowError("Unable to complete restore: " & strError, "", False, "")
    Else
      VeltaLiaMessageBox.ShowMessage("Restoration Complete", False, "")
    End If

  End Sub

  ''' <summary>
  ''' Projects are cleared before files, so a failure on the second update leaves the project
  ''' markers cleared but the file markers intact.
  ''' </summary>
  Private Function ResetRecoveryFields() As String
    Dim strSql As String = "UPDATE VeltaLiaProjects SET RestoredFrom = NULL, RestoredFileDate = NULL"
    Dim strError As String = String.Empty

    Connection.ExecuteNonQuery(strSql, strError)
    If strError <> String.Empty Then
      Return strError
    End If

    strSql = "UPDATE VeltaLiaFiles SET RestoredFrom = NULL, RestoredFileDate = NULL, RestoredCurrent = 0"
    Connection.ExecuteNonQuery(strSql, strError)
    If strError <> String.Empty Then
      Return strError
    End If

    Return strError
  End Function

  Private Function ProcessProjects() As String
    Dim strError As String = String.Empty
    ' The error comes back through the ByRef argument, and the table is not used when it is set.
    Dim dt As DataTable = GetProjects(strError)
    If strError <> String.Empty Then
      Return strError
    End If

    pbProjects.Value = 0
    ' One step per project; the step is taken after ProcessProject returns, even when that project
    ' failed.
    pbProjects.Maximum = dt.Rows.Count

    ' For each row in the project table...
    For Each dr As DataRow In dt.Rows
      lblProjects.Text = "Processing Project: " & SwDataRow.GetStringValue(dr, "ProjectName", "", "")
      ' All work runs on the UI thread, so this is what repaints the label and lets a Cancel click
      ' set Abort.
      Application.DoEvents()

      ' If I've been requested to abort, then abort.
      If Me.Abort Then
        Exit For
      End If

      ' Process the project
      strError = ProcessProject(dr)
      SwProgressBar.IncrementValue(pbProjects, 1)

      ' Check for error
      If strError <> String.Empty Then
        Exit For
      End If
    Next

    Return strError
  End Function

  Private Function GetProjects(ByRef strError As String) As DataTable
    ' Only projects whose Status is NULL are restored; the report uses the same selection.
    Dim strSql As String = "SELECT * FROM VeltaLiaProjects WHERE Status IS NULL"
    Return Connection.ExecuteDataTable(strSql, "Projects", strError)
  End Function

  Private Function ProcessProject(ByVal drProject As DataRow) As String
    Dim strError As String = String.Empty
    Dim strSql As String = String.Empty
    Dim intProjectId As Integer = SwDataRow.GetIntegerValue(drProject, "ProjectId", 0, 0)
    Dim dt As DataTable = GetProjectFiles(intProjectId, strError)
    If strError <> String.Empty Then
      Return strError
    End If

    pbFiles.Value = 0
    ' The bar advances only when a file reaches its current version, so it can stop short of its
    ' maximum.
    pbFiles.Maximum = dt.Rows.Count

    ' Get the unique set of nodes...
    Dim dtNodes As DataTable = New DataView(dt).ToTable(True, "ProjectId", "QTNID", "Name")

    ' Ensure the directory cache exists
    Dim strCacheDirectory As String = SwDataRow.GetStringValue(drProject, "ProjectName", "", "") & " {" & intProjectId & "}"
    strError = SwDirectory.DirectoryEnsureExists(strCacheDirectory)
    If strError <> String.Empty Then
      Return strError
    End If

    ' Ensure the project folder cache exists
    Dim strProjectFolder As String = VeltaLiaServerSynch.GetProjectFolder(intProjectId, strError)
    If strError <> String.Empty Then
      Return strError
    End If

    ' Ensure the file system folder cache exists
    Dim strProjectFsFolder As String = SwFile.FileSpecWithTrailingSlash(strProjectFolder) & "File System"
    strError = SwDirectory.DirectoryEnsureExists(strProjectFsFolder)
    If strError <> String.Empty Then
      Return strError
    End If

    ' Calculate some helpful filespecs
    Dim strCacheProjectSspFile As String = strProjectFolder & VeltaLiaProject.ManagedFileNames.ProjectFileName


    ' For each recovery folder in the list...
    For Each strFolder In Me.RecoveryFolders
      ' If aborting, then abort
      If Me.Abort Then
        Exit For
      End If

      ' Find the folder
      Dim strRecoveryFolders As String() = SwDirectory.DirectoryGetDirectories(strFolder)

      ' Ensure a recovery folder exists, if not, then skip it
      If strRecoveryFolders IsNot Nothing AndAlso strRecoveryFolders.Length > 0 Then
        ' Calculate some helpful filespecs
        Dim strSspFolder As String = strRecoveryFolders(0) & "\" & strCacheDirectory & "\"

        ' If the source project directory does not exist, then just ignore
        If Not SwDirectory.DirectoryExists(strSspFolder) Then
          Continue For
        End If

        ' Calculate more helpful filespecs
        Dim strSspProjectFile As String = strSspFolder & "_~Project.ssp"
        Dim strSspFsFolder As String = strSspFolder & "File System\"

        ' If the source project directory does not exist, then just ignore
        If Not SwDirectory.DirectoryExists(strSspFsFolder) Then
          ' A snapshot needs both the project folder and its File System subfolder, or it is
          ' skipped entirely, project file included.
          Continue For
        End If

        ' If the project file in the folder is newer, then copy it
        If SwFile.FileExists(strSspProjectFile) AndAlso (Not SwFile.FileExists(strCacheProjectSspFile) OrElse SwFile.FileGetLastWriteTime(strSspProjectFile).CompareTo(SwFile.FileGetLastWriteTime(strCacheProjectSspFile)) > 0) Then
          strError = SwFile.FileCopy(strSspProjectFile, strCacheProjectSspFile, True)
          If strError <> String.Empty Then
            ' An error leaves the snapshot loop, and strError is returned at the end of the
            ' function.
            Exit For
          End If

          strSql = "UPDATE VeltaLiaProjects SET RestoredFrom = " & SwString.StrSqlParam(SwDirectory.DirectoryGetFolderName(strFolder), False) & "RestoredFileDate = " & SwString.StrSqlDate(SwFile.FileGetLastWriteTime(strSspProjectFile), False) & " WHERE ProjectId = " & intProjectId
          Connection.ExecuteNonQuery(strSql, strError)
          If strError <> String.Empty Then
            Exit For
          End If
        End If

        ' If a file in the project file is newer, then copy it, also...
        For Each drNode As DataRow In dtNodes.Rows
          ' Aborting returns strError as it stands, which is empty unless set earlier, so the
          ' Start handler then reports completion.
          If Me.Abort Then Return strError

          Dim intNodeId = SwDataRow.GetIntegerValue(drNode, "QTNID", 0, 0)
          ' For example, node "Docs" with QTNID 12 maps to "Docs {12}\" under the snapshot's File
          ' System folder.
          Dim strNodeFolder = SwDataRow.GetStringValue(drNode, "Name", "", "") & " {" & intNodeId & "}\"
          Dim strSspNodeFolder = strSspFsFolder & strNodeFolder

          ' If the directory in the SSP folder doesn't exist, then continue
          If Not SwDirectory.DirectoryExists(strSspNodeFolder) Then
            Continue For
          End If

          ' Ensure the project node cache exists
          Dim strNodeCache = VeltaLiaServerSynch.GetNodeFolder(intNodeId, intProjectId, True, True, "")

          ' Okay, get the files for this node, in the project, that need to be recovered
          Dim dv As New DataView(dt)
          ' The filter reads the in-memory RestoredCurrent, which is updated below, so a file made
          ' current in one snapshot is not looked at in later ones.
          dv.RowFilter = "NodeId = " & SwDataRow.GetStringValue(drNode, "QTNID", "", "") & " AND RestoredCurrent = 0"

          For Each drv As DataRowView In dv
            If Me.Abort Then Return strError

            Dim strFileName = SwDataRow.GetStringValue(drv.Row, "FileName", "", "")
            Dim strSspFile = strSspNodeFolder & strFileName

            ' If the file to recover does not exist, just ignore
            If Not SwFile.FileExists(strSspFile) Then
              Continue For
            End If

            Dim dtFileLastModified = SwFile.FileGetLastWriteTime(strSspFile)
            Dim dtFileSaved = SwDataRow.GetDateValue(drv.Row, "RestoredFileDate")
            Dim dtFileModified = SwDataRow.GetDateValue(drv.Row, "LastModifiedDate")

            ' If the file to recover does not have a LastWrite newer than any other recovery file
            ' then just ignore it
            If dtFileLastModified.CompareTo(dtFileSaved) <= 0 Then
              Continue For
            End If

            ' Go ahead and copy the file to its destination
            strError = SwFile.FileCopy(strSspFile, strNodeCache & strFileName, True)
            If strError <> String.Empty Then
              Return strError
            End If

            ' Now, update the table to reflect how things are going
            strSql = "UPDATE VeltaLiaFiles SET  RestoredCurrent = '" & SwDate.IsEffectivelyEqual(dtFileLastModified, dtFileModified).ToString & "',  RestoredFileDate = " & SwString.StrSqlDate(dtFileLastModified, False) & ",  RestoredFrom = " & SwString.StrSql(SwDirectory.DirectoryGetFolderName(strFolder)) & " WHERE FileId = " & SwDataRow.GetStringValue(drv.Row, "FileId", "", "")
            Connection.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
              Return strError
            End If

            ' Update the data row
            drv("RestoredCurrent") = SwDate.IsEffectivelyEqual(dtFileLastModified, dtFileModified)
            drv("RestoredFileDate") = dtFileLastModified
            drv("RestoredFrom") = SwDirectory.DirectoryGetFolderName(strFolder)

            ' If this is the most recent file...
            If SwDataRow.GetBooleanValue(drv.Row, "RestoredCurrent") Then
              SwProgressBar.IncrementValue(pbFiles, 1)
            End If
          Next
        Next

        ' If the number of files [to process] is zero, then finish
        If dt.Select("RestoredCurrent = 0").Length = 0 Then
          Exit For
        End If
      End If
    Next

    Return strError
  End Function

  Private Function GetProjectFiles(ByVal intProjectId As Integer, ByRef strError As String) As DataTable
    ' The inner join keeps only files whose node exists in the same project. In SQL, a NULL Status
    ' fails the <> 'Deleted' test, so rows with no Status are left out too.
    Dim strSql As String = "SELECT * FROM VeltaLiaGraphNodes" & " INNER JOIN VeltaLiaFiles ON VeltaLiaGraphNodes.QTNID = VeltaLiaFiles.NodeId AND VeltaLiaGraphNodes.ProjectId = VeltaLiaFiles.ProjectId" & " WHERE VeltaLiaGraphNodes.ProjectId = " & intProjectId & " AND VeltaLiaFiles.Status <> 'Deleted' AND VeltaLiaGraphNodes.Status <> 'Deleted'"
    Return Connection.ExecuteDataTable(strSql, "Files", strError)
  End Function

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnCancel.Click
    ' Only the flag is set; work stops at the next point where a loop checks it.
    Me.Abort = True
  End Sub

  Private Sub btnGenerateReport_Click(sender As Object, e As EventArgs) Handles btnGenerateReport.Click
    Dim strReportFile As String = SwFile.GetFileSave(".", "", "", "CSV Files(*.csv)|*.csv", "*.csv")

    ' An empty path means there is nowhere to write, so no report is built.
    If strReportFile = String.Empty Then
      Return
    End If

    Dim strError = GenerateReport(strReportFile)
    If strError <> String.Empty Then
      VeltaLiaMessageBox.ShowError("Error generating report: " & strError, "", False, "")
    End If

  End Sub

  ''' <summary>
  ''' The report reads the saved database state, not the tables used during a restore, and writes
  ''' one CSV line per file, grouped by node.
  ''' </summary>
  Private Function GenerateReport(ByVal strFile As String) As String
    Dim strError As String = String.Empty
    Dim sb As New System.Text.StringBuilder
    ' The first Restored From and Restored Filedate pair holds the project's values; the pair at
    ' the end holds the file's own values.
    sb.Append("ProjectId, Project Name, Restored From, Restored Filedate, Node Id, Node Name, FileId, File Name, Restored Current, Last Modified Date, Restored Filedate, Restored From" & vbCrLf)
    Dim dtProjects As DataTable = GetProjects(strError)
    If strError <> String.Empty Then
      Return strError
    End If

    For Each drProject As DataRow In dtProjects.Rows
      Dim intProjectId = SwDataRow.GetIntegerValue(drProject, "ProjectId", 0, 0)
      Dim dt As DataTable = GetProjectFiles(intProjectId, strError)
      If strError <> String.Empty Then
        Return strError
      End If

      ' Get the unique set of nodes...
      Dim dtNodes As DataTable = New DataView(dt).ToTable(True, "ProjectId", "QTNID", "Name")

      For Each drNode As DataRow In dtNodes.Rows
        Dim dvFiles As New DataView(dt)

        dvFiles.RowFilter = "NodeId = " & SwDataRow.GetStringValue(drNode, "QTNID", "", "")
        For Each drv As DataRowView In dvFiles
          Dim drFile = drv.Row
          sb.Append(intProjectId & ",")
          sb.Append(SwString.StrCsv(SwDataRow.GetStringValue(drProject, "ProjectName", "", "")) & ",")
          sb.Append(SwString.StrCsv(SwDataRow.GetStringValue(drProject, "RestoredFrom", "", "")) & ",")
          ' Dates and ids are written as returned, without escaping; only the text fields go
          ' through StrCsv.
          sb.Append(SwDataRow.GetStringValue(drProject, "RestoredFileDate", "", "") & ",")
          sb.Append(SwDataRow.GetStringValue(drNode, "QTNID", "", "") & ",")
          sb.Append(SwString.StrCsv(SwDataRow.GetStringValue(drNode, "Name", "", "")) & ",")
          sb.Append(SwDataRow.GetStringValue(drFile, "FileId", "", "") & ",")
          sb.Append(SwString.StrCsv(SwDataRow.GetStringValue(drFile, "FileName", "", "")) & ",")
          sb.Append(SwDataRow.GetBooleanValue(drFile, "RestoredCurrent") & ",")
          sb.Append(SwDataRow.GetStringValue(drFile, "LastModifiedDate", "", "") & ",")
          sb.Append(SwDataRow.GetStringValue(drFile, "RestoredFileDate", "", "") & ",")
          sb.Append(SwString.StrCsv(SwDataRow.GetStringValue(drFile, "RestoredFrom", "", "")) & vbCrLf)
        Next
      Next
    Next

    ' The file is written only after every project is read, so an earlier query error produces no
    ' file. Success is reported here, which is why the caller shows only errors.
    SwFile.FileWriteAll(strFile, sb.ToString)
    VeltaLiaMessageBox.ShowMessage("The report has been generated.", False, "")

    Return strError
  End Function

End Class
