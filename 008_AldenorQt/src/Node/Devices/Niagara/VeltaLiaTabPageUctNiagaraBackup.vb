' A property page that downloads a Niagara station backup over HTTP into the node's files and
' converts between XML, SNS and DB backups with a local tool. Loading fills the URL list from the
' node's private and public URLs and clears the credentials only when a different node is shown.
' It then refreshes the release list and the format radio buttons. A download runs synchronously
' through BackupStation, whose callback updates the status label, pumps messages so Abort can be
' clicked, and hands back the Abort flag. Conversion writes and starts a batch file, then polls
' each second until it exits and refreshes the file list. The page never reports itself dirty and
' saves nothing to the node.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Aldenor.Net
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Devices.Base
Imports Aldenor.Qt.Node.GraphNode
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.IO
Imports Aldenor.Types

Namespace Node.Devices.Niagara
Public Class VeltaLiaTabPageUctNiagaraBackup
    Inherits VeltaLiaPropertyPageUserControl

    ''' <summary>
    ''' Shared by every instance, so the chosen release survives switching between nodes. It is read
    ''' when the release list is populated and rewritten whenever the selection changes.
    ''' </summary>
    Private Shared mvarLastSelectedRelease As String = ""
    ''' <summary>
    ''' Gates both the Convert button and ConvertToRelease, and is passed on when the release list
    ''' is populated.
    ''' </summary>
    Public Property NiagaraInstalled As Boolean

    Public Shared Property LastSelectedRelease As String
        Get
            Return mvarLastSelectedRelease
        End Get
        Set(value As String)
            mvarLastSelectedRelease = value
        End Set
    End Property

    Public Overrides Function IsPageDirty() As Boolean
        Return False
    End Function

    Public Overrides Function LoadPageFromNode() As String
        ' A Static local keeps its value between calls, so it remembers the last node shown and
        ' lets the credentials survive reloads of the same node.
        Static mvarNode As VeltaLiaNode = Nothing
        lblStatus.Text = ""
        ' Option Strict Off permits this implicit narrowing, so it throws InvalidCastException at
        ' run time if QtNode is another node type.
        Dim valFile As VeltaLiaNiagaraDeviceNode = QtNode
        Me.cbxUrl.Text = ""
        Me.cbxUrl.Items.Clear()
        ' The private URL is added first, so when both exist it becomes the default selection.
        If valFile.PrivateUrl <> "" Then Me.cbxUrl.Items.Add(valFile.PrivateUrl)
        If valFile.PublicUrl <> "" Then Me.cbxUrl.Items.Add(valFile.PublicUrl)
        If Me.cbxUrl.Items.Count > 0 Then Me.cbxUrl.SelectedIndex = 0

        If QtNode IsNot mvarNode Then
            Me.txtUserName.Text = ""
            Me.txtPassword.Text = ""
            mvarNode = QtNode
        End If
        PopulateNiagaraReleaseList()
        ' Must run before EnableDisableControls: it unchecks every format button, which leaves
        ' Convert disabled right after a load.
        UpdateBackupFileRadioButtons()
        EnableDisableControls()

        Return "" ' if problem, return error message.
    End Function

    Public Overrides Function SavePageToNode() As String
        Return ""
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

    ' this is called when to make sure buttons are not enabled if not valid
    Private Sub EnableDisableControls()
        Me.btnGetStationBackup.Enabled = Me.cbxUrl.Text.Trim <> ""
        ' Convert needs both a source and a target format checked, plus an installed Niagara.
        Me.btnConvert.Enabled = (ConvertFromFormat() <> "" AndAlso ConvertToFormat() <> "" AndAlso NiagaraInstalled)
    End Sub

    Private Sub txtIpAddress_TextChanged(sender As Object, e As EventArgs)
        EnableDisableControls()
    End Sub

    Private Sub btnGetStationBackup_Click(sender As Object, e As EventArgs) Handles btnGetStationBackup.Click
        ' The backup is saved as config.xml when the XML option is checked and as config.sns
        ' otherwise.
        GetBackup("config", SwString.IIf(optBackupXml.Checked, "xml", "sns"))
    End Sub

    ' gets the backups and saves it in the project (replaces the current one)
    Private Sub GetBackup(strConfigFileName As String, strFormat As String)
        ' Enabled before the blocking download, so the callback's DoEvents can deliver an Abort
        ' click.
        btnAbort.Enabled = True
        Dim valFile As VeltaLiaNiagaraDeviceNode = QtNode
        Dim strFullPath As String = valFile.GetManagedFileFullPath(strConfigFileName & "." & strFormat, True)
        Dim strReturn As String = BackupStation(cbxUrl.Text, txtUserName.Text, txtPassword.Text, 60000, strFormat, strFullPath)
        If strReturn <> "" Then
        Else
        End If
        btnAbort.Enabled = False
        lblStatus.Text = ""
        If strReturn <> "" Then
            VeltaLiaMessageBox.ShowError("Unable to Get Backup: " & strReturn)
        Else
            VeltaLiaMessageBox.ShowMessage("Downloaded " & SwString.StrFormatByteCount(SwFile.FileSize(strFullPath)) & " successfully")
        End If
        ' Refreshing afterwards lets the new file and its timestamp appear in the file list and on
        ' the radio buttons.
        valFile.FileManager.RefreshList()
        UpdateBackupFileRadioButtons()
    End Sub

    Dim mvarAbort As Boolean
    Public Property Abort() As Boolean
        Get
            Abort = mvarAbort
        End Get
        Set(ByVal Value As Boolean)
            mvarAbort = Value
        End Set
    End Property

    Dim mvarProgressBytes As Integer
    Public Property ProgressBytes() As Integer
        Get
            ProgressBytes = mvarProgressBytes
        End Get
        Set(ByVal Value As Integer)
            mvarProgressBytes = Value
        End Set
    End Property

    Function ProgressBytesString() As String
        ProgressBytesString = SwString.StrFormatByteCount(mvarProgressBytes)
    End Function

    Dim mvarProgressFrequency As Double = 0.25
    Public Property ProgressFrequency() As Double
        Get
            ProgressFrequency = mvarProgressFrequency
        End Get
        Set(ByVal Value As Double)
            mvarProgressFrequency = Value
        End Set
    End Property

    Dim mvarLastProgress As Date
    ''' <summary>
    ''' Throttles status updates to one per ProgressFrequency seconds. With 0.25, a call only
    ''' updates the label if the last update is more than 0.25 s old. mvarLastProgress starts at
    ''' Date.MinValue, so the first call always updates.
    ''' </summary>
    Private Function BackupStationCallback(ByVal intBytesRead As Integer) As Boolean
        If mvarLastProgress < Now.AddSeconds(-ProgressFrequency) Then
            lblStatus.Text = "Downloading... " & SwString.StrFormatByteCount(intBytesRead)
            ' Lets the label repaint and lets the Abort button's click run while the download
            ' blocks the UI thread.
            Application.DoEvents()
            mvarLastProgress = Now
        End If

        Return Abort
    End Function

    ''''''''''''''''''Backs up a station, returns a blank string if there was no error, and the message if there was a problem.
    ''''''''''''''''''If anything other than XML is chosen as the strBackupFormat, assumes the resulting file is binary
    Public Function BackupStation(ByVal strUrl As String, ByVal strUserID As String, ByVal strPassword As String, ByVal intTimeout As Integer, ByVal strBackupFormat As String, ByVal strSaveToFileName As String) As String
        Dim strReturn As String = ""

        ' Reset here so an abort left over from an earlier download does not affect this one.
        Abort = False

        Dim objRequestParameters As SwWebRequestParameters
        Dim objRequestBinaryParameters As SwWebRequestParameters
        ' The format is matched case-insensitively and sent lowercased, so "Xml" yields
        ' ".../prism/backup?format=xml". Any other format makes no request and returns an empty
        ' string.
        Select Case strBackupFormat.ToUpper
            Case "XML"
                objRequestParameters = New SwWebRequestParameters("http://" & strUrl & "/prism/backup?format=" & strBackupFormat.ToLower, strUserID, strPassword, intTimeout, strSaveToFileName, AddressOf BackupStationCallback)
                If Not SwWebRequest.MakeWebRequestToTextFile(objRequestParameters, strReturn) Then
                    GoTo StopRoutine
                End If
            Case "SNS"
                objRequestBinaryParameters = New SwWebRequestParameters("http://" & strUrl & "/prism/backup?format=" & strBackupFormat.ToLower, strUserID, strPassword, intTimeout, strSaveToFileName, AddressOf BackupStationCallback)
                If Not SwWebRequest.MakeWebRequestToBinaryFile(objRequestBinaryParameters, strReturn) Then
                    GoTo StopRoutine
                End If
        End Select

StopRoutine:
        BackupStation = strReturn
    End Function

    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
        Abort = True
    End Sub

    Private Sub PopulateNiagaraReleaseList()
        VeltaLiaNiagaraStationManager.PopulateNiagaraReleaseList(Me.cbxRelease, LastSelectedRelease, NiagaraInstalled)
    End Sub

    ' make sure all the radio buttons (for conversion) are appropriately set to having a file or not
    Private Sub UpdateBackupFileRadioButtons()
        ' Source buttons are disabled when their file is missing. Target buttons stay enabled
        ' because the conversion creates that file.
        UpdateBackupFileRadioButton(Me.optFromXml, "XML", True)
        UpdateBackupFileRadioButton(Me.optFromSns, "SNS", True)
        UpdateBackupFileRadioButton(Me.optFromDb, "DB", True)

        UpdateBackupFileRadioButton(Me.optToXml, "XML", False)
        UpdateBackupFileRadioButton(Me.optToSns, "SNS", False)
        UpdateBackupFileRadioButton(Me.optToDb, "DB", False)
    End Sub

    Private Sub UpdateBackupFileRadioButton(opt As RadioButton, strFormat As String, boolDisableIfFileNotFound As Boolean)
        opt.Checked = False
        ' Removing before adding keeps exactly one subscription even though this runs on every
        ' page load.
        RemoveHandler opt.CheckedChanged, AddressOf optConvert_CheckedChanged
        AddHandler opt.CheckedChanged, AddressOf optConvert_CheckedChanged
        Dim strFolderPath As String = QtNode.CastToGraphNode.FileManager.GetNodeFolderPath(True, True, "")

        ' The folder path is concatenated directly, so it must already end with a separator.
        Dim strFileName As String = strFolderPath & "config." & strFormat
        If SwFile.FileExists(strFileName) Then
            opt.Text = strFormat & "  (" & SwDate.Format(SwFile.FileGetLastWriteTime(strFileName), "mm/dd/yy hh:mm") & ")"
            opt.Enabled = True
        Else
            opt.Text = strFormat & "  (does not exist)"
            opt.Enabled = (Not boolDisableIfFileNotFound)
        End If
    End Sub

    Private Sub cbxRelease_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxRelease.SelectedIndexChanged
        If cbxRelease.SelectedItem Is Nothing Then
            LastSelectedRelease = ""
        Else
            ' Option Strict Off lets the Object item convert to String implicitly.
            LastSelectedRelease = cbxRelease.SelectedItem
        End If
    End Sub

    Private Sub optConvert_CheckedChanged(sender As Object, e As EventArgs)
        EnableDisableControls()
    End Sub

    ' returns the release to convert to, or "" if it shouldn't convert.
    Private Function ConvertToRelease() As String
        If Not NiagaraInstalled Then Return ""
        ' Returns Nothing when no release is selected, which concatenates as an empty string in
        ' the tool path.
        Return cbxRelease.SelectedItem
    End Function

    ' returns the format to convert from or "" if it shouldn't convert.
    Private Function ConvertFromFormat() As String
        If optFromXml.Checked Then
            Return "xml"
        ElseIf optFromSns.Checked Then
            Return "sns"
        ElseIf optFromDb.Checked Then
            Return "db"
        Else
            Return ""
        End If
    End Function

    ' returns the format to convert to or "" if it shouldn't convert.
    Private Function ConvertToFormat() As String
        If optToXml.Checked Then
            Return "xml"
        ElseIf optToSns.Checked Then
            Return "sns"
        ElseIf optToDb.Checked Then
            Return "db"
        Else
            Return ""
        End If
    End Function

    ' starts the convert process
    Private Sub btnConvert_Click(sender As Object, e As EventArgs) Handles btnConvert.Click
        Dim strError As String = ""

        Dim strDataFolder As String = QtNode.CastToGraphNode.FileManager.GetNodeFolderPath(True, True, "")
        ' The tool path is built from the selected release, giving
        ' C:\Niagara\<release>\nre\bin\dbadmin.exe followed by a space that separates it from the
        ' arguments.
        Dim strNiagaraDbAdminPath As String = "C:\Niagara\" & ConvertToRelease() & "\nre\bin\dbadmin.exe "
        Dim strNiagaraFileName = """" & strDataFolder & "config." & ConvertFromFormat() & """ "
        ' For XML to SNS this gives "<folder>config.xml" c xml sns /file /v.
        Dim strParameters As String = strNiagaraFileName & "c " & ConvertFromFormat() & " " & ConvertToFormat() & " /file /v"
        Dim strStationRemovalConvertBatText As New System.Text.StringBuilder
        strStationRemovalConvertBatText.AppendLine(strNiagaraDbAdminPath & strParameters)
        ' Pause keeps the console open so the output can be read. The process, and so the polling,
        ' does not end until a key is pressed.
        strStationRemovalConvertBatText.AppendLine("Pause")
        Dim strStationRemovalConvertBat As String = SwFile.ApplicationPathWithTrailingSlash & "temp\NiagaraConvert.bat"
        SwFile.FileWriteAll(strStationRemovalConvertBat, strStationRemovalConvertBatText.ToString)

        Dim objStartInfo As New ProcessStartInfo(strStationRemovalConvertBat)
        objStartInfo.WorkingDirectory = "C:\"
        objStartInfo.WindowStyle = ProcessWindowStyle.Normal

        Try
            ' A repeated Convert click tears down the previous timer and process first, so only
            ' one timer ever polls.
            If mvarConvertDoneTimer IsNot Nothing Then
                RemoveHandler mvarConvertDoneTimer.Tick, AddressOf mvarConvertDoneTimer_Tick
                mvarConvertDoneTimer.Dispose()
            End If
            If mvarConvertProcess IsNot Nothing Then mvarConvertProcess.Dispose()
            ' If Process.Start throws, the catch shows the message and no new timer is created.
            mvarConvertProcess = Process.Start(objStartInfo)
            mvarConvertDoneTimer = New Timer
            AddHandler mvarConvertDoneTimer.Tick, AddressOf mvarConvertDoneTimer_Tick
            mvarConvertDoneTimer.Interval = 1000 ' one second
            mvarConvertDoneTimer.Start()
        Catch ex As Exception
            strError = ex.Message
        End Try

        If strError <> "" Then
            VeltaLiaMessageBox.ShowError(strError)
        End If

    End Sub

    Dim mvarConvertProcess As Process
    Dim mvarConvertDoneTimer As Timer
    Private Sub mvarConvertDoneTimer_Tick(sender As Object, e As EventArgs)
        ' The process is Nothing here when the convert never started, so the timer is simply
        ' disposed.
        If mvarConvertProcess Is Nothing Then
            ' means it couldn't start
            If mvarConvertDoneTimer IsNot Nothing Then mvarConvertDoneTimer.Dispose()
        ElseIf mvarConvertProcess.HasExited Then
            Dim valFile As VeltaLiaNiagaraDeviceNode = QtNode
            valFile.FileManager.RefreshList()
            UpdateBackupFileRadioButtons()

            mvarConvertDoneTimer.Dispose()
            ' Clearing both fields stops the next Convert click from disposing them a second time.
            mvarConvertDoneTimer = Nothing
            mvarConvertProcess.Dispose()
            mvarConvertProcess = Nothing

        End If
    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click

    End Sub
End Class
End Namespace
