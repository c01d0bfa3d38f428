' Scans the Visio (.vsd) files attached to a tree node, and optionally to all its descendants. For
' each drawing it records a file type and a scan timestamp in the file's extended properties, and
' can optionally write a part number and Neuron ID to the node's device. Initialize must run
' first: it stores the node and hooks the project-closing events. Then btnScan_Click or
' AutoScanVisioFiles runs ScanFiles synchronously, which calls ScanVisioFile for each file that
' needs it, using one shared Visio application. IsRunning and Abort are the shared state: while a
' scan runs, closing the form or clicking Close becomes an abort request, which ScanFiles checks
' before each file.
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types
Imports Aldenor.IO
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Aldenor.Windows.Forms
Imports Aldenor.Office
Imports Visio = Microsoft.Office.Interop.Visio

Namespace UI.Node.Files
Public Class VeltaLiaFormFileScanner

    Private mvarTreeNode As VeltaLiaTreeNode
    Private mvarAutoScanVisioFileMode As Boolean
    Private mvarIsRunning As Boolean
    ''' <summary>
    ''' Set by the close paths while a scan is running; ScanFiles checks it before each file and
    ''' again after each node.
    ''' </summary>
    Private mvarAbort As Boolean

    Public Property TreeNode() As VeltaLiaTreeNode
        Get
            TreeNode = mvarTreeNode
        End Get
        Set(ByVal Value As VeltaLiaTreeNode)
            mvarTreeNode = Value
        End Set
    End Property
    Private Property AutoScanVisioFileMode() As Boolean
        Get
            AutoScanVisioFileMode = mvarAutoScanVisioFileMode
        End Get
        Set(ByVal Value As Boolean)
            mvarAutoScanVisioFileMode = Value
        End Set
    End Property
    Public Property IsRunning() As Boolean
        Get
            IsRunning = mvarIsRunning
        End Get
        Set(ByVal Value As Boolean)
            mvarIsRunning = Value
            ' While running, the scan button and every control except Close are disabled, so Close
            ' stays available as the abort trigger; lblStatus is re-enabled so its progress text
            ' stays readable.
            Me.btnScan.Enabled = Not (mvarIsRunning)
            Aldenor.Windows.Forms.SwForm.EnableAllControlsExcept(Me, Me.btnClose, Not (Value))
            Me.lblStatus.Enabled = True
        End Set
    End Property
    Public Property Abort() As Boolean
        Get
            Abort = mvarAbort
        End Get
        Set(ByVal Value As Boolean)
            mvarAbort = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be called before a scan, since ScanFiles reads TreeNode. The ProjectClosing handler
    ''' closes this form together with the project, and FormClosed removes both handlers again.
    ''' </summary>
    Public Sub Initialize(ByVal tn As VeltaLiaTreeNode)
        mvarTreeNode = tn

        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        ' Handler for if the main application is closed:
        '
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf Me.StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf Me.StudioForm_ProjectClosed

        Me.lblStatus.Text = String.Empty
    End Sub
    ''' <summary>
    ''' Runs with a fixed preset (Visio files, determine type, no device update, no forced rescan,
    ''' recursive) and shows the form on top during the run. It returns True unless an abort was
    ''' requested, and the collected messages are dropped rather than shown.
    ''' </summary>
    Public Function AutoScanVisioFiles() As Boolean
        Me.AutoScanVisioFileMode = True

        Me.chkVisioFiles.Checked = True
        Me.chkVisioDetermineFileType.Checked = True
        Me.chkVisioUpdateWptDeviceProperties.Checked = False
        Me.chkForceRescan.Checked = False
        Me.chkRecursive.Checked = True

        Me.Show()
        SwForm.SetAlwaysOnTop(Me, True)

        Me.Text = "Scanning Visio Files..."

        Me.Abort = False
        Me.IsRunning = True
        Dim success As Boolean
        Dim mlOutput As SwMessageCollection = Me.ScanFiles()
        success = Not (Me.Abort)
        ' IsRunning is already False when Close runs, so the FormClosing handler does not turn
        ' this close into an abort and cancel it.
        Me.IsRunning = False
        SwForm.SetAlwaysOnTop(Me, False)
        Me.Close()
        Return success
    End Function
    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Close()
    End Sub
    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Do nothing
    End Sub
    ''' <summary>
    ''' Unhooks the global studio-form events so they no longer point at this closed form.
    ''' </summary>
    Private Sub VeltaLiaFormWptFileScanner_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf Me.StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf Me.StudioForm_ProjectClosed
    End Sub
    ''' <summary>
    ''' A user close during a scan is cancelled and only flags Abort; the scan stops at its next
    ''' check and the running method closes or shows results afterwards.
    ''' </summary>
    Private Sub VeltaLiaFormWptFileScanner_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso (Me.IsRunning) Then
            Me.Abort = True
            e.Cancel = True
        End If
    End Sub
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        If Me.IsRunning Then
            Me.Abort = True
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Runs the scan synchronously and then hands its messages to a results viewer.
    ''' </summary>
    Private Sub btnScan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnScan.Click
        Me.Abort = False
        Me.IsRunning = True
        Dim mlOutput As SwMessageCollection = Me.ScanFiles()
        Me.IsRunning = False

        Dim fm As VeltaLiaMessageCollectionViewer = New VeltaLiaMessageCollectionViewer
        fm.Initialize(mlOutput, "File Scan Results", Nothing, False, False)
        fm.Width = 700
        fm.Show()
        fm.WindowState = FormWindowState.Normal
        fm.SetAlwaysOnTopUntilUserInteracts()
        fm.CloseCreatorForm(Me)
    End Sub
    Private Sub chkVisioDetermineFileType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisioDetermineFileType.CheckedChanged
        ' Whenever the box changes it is forced back to checked, so file-type detection cannot be
        ' switched off from the UI.
        Me.chkVisioDetermineFileType.Checked = True
    End Sub
    ''' <summary>
    ''' Device properties may only be updated when the project is writable; otherwise the user is
    ''' warned and the box is cleared. Clearing it fires this handler again, but the outer If then
    ''' fails, so it does not loop.
    ''' </summary>
    Private Sub chkVisioUpdateWptDeviceProperties_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisioUpdateWptDeviceProperties.CheckedChanged
        If Me.chkVisioUpdateWptDeviceProperties.Checked Then
            If VeltaLiaGlobals.Current.CurrentProject.IsReadOnly Then
                VeltaLiaMessageBox.ShowWarning("In order to update the Device Properties, the Project must be Checked Out." & vbCrLf & vbCrLf & _
                                    Chr(149) & "  Indicate that you want to Modify the Network Tree when opening the Project" & vbCrLf & _
                                    Chr(149) & "  Select 'Check Out Project' from the File menu")
                Me.chkVisioUpdateWptDeviceProperties.Checked = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scans in two passes: the first counts the files on every node to size the progress bar, and
    ''' the second filters and scans them. Each node's file manager has refresh suspended while its
    ''' files are scanned; then its files are saved, refresh is resumed in a Finally, and the list
    ''' is refreshed. The Visio application is quit in the outer Finally even if an exception
    ''' escapes.
    ''' </summary>
    Public Function ScanFiles() As SwMessageCollection
        Dim swVisApp As New SwVisioApplication
        Dim mlOutput As New SwMessageCollection()

        Dim tnList As VeltaLiaTreeNodeList
        If Me.chkRecursive.Checked Then
            tnList = Me.TreeNode.GetDescendentNodes(False, VeltaLiaGraphNodeSetName.All)
        Else
            tnList = New VeltaLiaTreeNodeList
        End If
        ' The root goes in at index 0 so it is scanned first; with recursive off it is the only
        ' item. For example, a root with 3 descendants gives "Scanning files in 4 items".
        tnList.Insert(0, Me.TreeNode)

        mlOutput.AddMessage("Scanning files in " & SwString.StrPlural("item", tnList.Count, "s"), SwMessageType.Information, 0, 0)

        ' Count the total number of files for the progress bar
        Dim ScannedFileNumberTotal As Integer = 0
        Try
            Dim FileCount As Integer = 0
            For Each tn As VeltaLiaTreeNode In tnList
                ' Every file counts here regardless of extension, and the second pass increments
                ' the bar before filtering, so the bar still reaches its maximum when files are
                ' skipped.
                FileCount += tn.DataNode.GetFileList(True, "", "").Count
            Next

            Me.pbStatus.Value = 0
            Me.pbStatus.Maximum = FileCount
            Dim tStart As Date = Date.Now
            Dim fileCountDownloaded As Integer = 0
            Dim totalFileSizeDownloaded As Long = 0
            For Each tn As VeltaLiaTreeNode In tnList
                tn.DataNode.FileManager.SuspendRefresh()
                Try

                    For Each qtFile As VeltaLiaFileNode In tn.DataNode.GetFileList(True, "", "")
                        Me.lblStatus.Text = "Scanning " & tn.GetPathByName(Me.TreeNode) & qtFile.Name.Value & "..."
                        SwProgressBar.IncrementValue(Me.pbStatus)

                        ' Exit For leaves only this node's file loop; the node's files are still
                        ' saved and its refresh resumed, and the check after RefreshList then
                        ' leaves the node loop.
                        If Me.Abort Then
                            mlOutput.AddMessage("Operation stopped by user", SwMessageType.Warning, 0, 0)
                            Exit For
                        End If

                        ' Lower-casing makes "Plan.VSD" match "vsd"; any other extension is
                        ' skipped.
                        Dim strExt As String = SwFile.FileSpecFileExt(qtFile.Name.Value).ToLower
                        Select Case strExt
                            Case "vsd"
                                If Not (Me.chkVisioFiles.Checked) Then Continue For
                                ' Without force rescan and without device updates, only files
                                ' whose type is still "Visio Drawing" go on. For example, a file
                                ' already typed "WorkPlace Tech Application" is skipped in that
                                ' case.
                                If Not (Me.chkForceRescan.Checked) Then
                                    ' If the drawing's type is already known, then skip it
                                    If Not (Me.chkVisioUpdateWptDeviceProperties.Checked) AndAlso _
                                       qtFile.GetFileType(Nothing) <> "Visio Drawing" Then
                                        Continue For
                                    End If
                                End If

                            Case Else
                                Continue For
                        End Select

                        ' Check if the File is already scanned (based on the timestamp):
                        Dim boolScanFile As Boolean = False
                        ' A file is scanned if it has no stored scan date, or if its last-modified
                        ' date differs from the stored one; force rescan overrides both. If the
                        ' stored date equals the modified date, the file is skipped unless forced.
                        Dim dtLastScan As Date = qtFile.ExtendedProperties.GetParameterDate("TimeStampOfFileFromLastScan")
                        If SwDate.IsEmptyDate(dtLastScan) Then
                            boolScanFile = True
                        Else
                            Dim dtLastModified As Date = qtFile.GetFileLastModifiedDate()
                            If Not (SwDate.IsEffectivelyEqual(dtLastModified, dtLastScan)) Then
                                boolScanFile = True
                            End If
                        End If

                        If Me.chkForceRescan.Checked Then
                            boolScanFile = True
                        End If

                        If boolScanFile Then
                            Select Case strExt
                                Case "vsd"
                                    ' Only files that must be fetched (NeedsDownload or Shadowed)
                                    ' count toward the download statistics, and their sizes are
                                    ' summed into a Long.
                                    If qtFile.GetFileSynchStatus.Value = VeltaLiaFileSyncStatus.NeedsDownload OrElse _
                                       qtFile.GetFileSynchStatus.Value = VeltaLiaFileSyncStatus.Shadowed Then
                                        fileCountDownloaded += 1
                                        totalFileSizeDownloaded += qtFile.GetFileSize
                                    End If
                                    '
                                    Me.ScanVisioFile(swVisApp, tn, qtFile, mlOutput)
                                    ' This counts files whose download or load then failed as
                                    ' well, because ScanVisioFile reports those only as messages.
                                    ScannedFileNumberTotal += 1
                            End Select
                        End If
                    Next

                    ' Persists the extended properties that ScanVisioFile set for this node's
                    ' files, including after an abort.
                    tn.DataNode.FileManager.SaveFiles()
                Finally
                    tn.DataNode.FileManager.ResumeRefresh()
                End Try
                tn.DataNode.FileManager.RefreshList()

                If Me.Abort Then Exit For
            Next

            ' tStart was taken after the counting pass, so the logged transfer span covers the
            ' scanning pass only.
            Dim tEnd As Date = Date.Now

            ' Report data transfer stats
            If VeltaLiaGlobals.Current.LogFileTransfers Then
                Dim dt As VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer
                dt.LogFileTransfer(VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "FileDownload", tStart, tEnd, fileCountDownloaded, totalFileSizeDownloaded)
            End If

        Finally
            ' If an exception escapes, Visio is still quit, but the summary messages below are not
            ' added.
            swVisApp.Quit()
        End Try

        Me.lblStatus.Text = String.Empty

        If ScannedFileNumberTotal = 0 Then
            mlOutput.AddMessage("There were no files that needed to be scanned", SwMessageType.Information, 0, 0)
        Else
            mlOutput.AddMessage("Scanned " & SwString.StrPlural("file", ScannedFileNumberTotal, "s"), SwMessageType.Information, 0, 0)
        End If
        Return mlOutput
    End Function
    ''' <summary>
    ''' Downloads the latest version, opens the drawing, reads user and property cells from the
    ''' document sheet with the first page sheet as a fallback, classifies the file, and optionally
    ''' updates the device. It then stores the scan timestamp and closes the drawing. On a download
    ''' or load failure it only adds an error message and returns, leaving the timestamp unset, so
    ''' the next ScanFiles run picks the file up again.
    ''' </summary>
    Public Sub ScanVisioFile(ByVal swVisApp As SwVisioApplication, ByVal tn As VeltaLiaTreeNode, ByVal qtFile As VeltaLiaFileNode, ByVal mlOutput As SwMessageCollection)
        mlOutput.AddMessage("Scanning Visio file '" & qtFile.Name.Value & "' (in " & tn.FullPath & ")", SwMessageType.Information, 1, 0)
        Dim errMsg3 As String = String.Empty
        If Not qtFile.EnsureLatestVersion(errMsg3, False, Nothing, False) Then
            Dim strError As String = "Unable to download file: " & errMsg3
            mlOutput.AddMessage(strError, SwMessageType.Error, 2, 0)
            Exit Sub
        End If

        ' Open the file.
        Dim visDoc As Visio.Document
        visDoc = swVisApp.OpenDrawing(qtFile.FileFullPath, 130)

        If visDoc Is Nothing Then
            Dim strError As String = "Unable to load file: " & swVisApp.ErrorMessage
            mlOutput.AddMessage(strError, SwMessageType.Error, 2, 0)
        Else
            Dim shpDoc As SwVisioShape = New SwVisioShape(visDoc.DocumentSheet)
            Dim shpTemplate As SwVisioShape = Nothing

            ' Get the WPT Version stored in the Document Properties:
            Dim WptVersion As String = shpDoc.GetCellStringValue("User.wptVersion")

            ' Populate some properties for a WPT file
            Dim strModelNumber As String = String.Empty
            Dim strProfileName As String = String.Empty
            If visDoc.Pages.Count > 0 Then
                ' Visio collections are 1-based; the first page's sheet is used as the template
                ' source only when the drawing has a page.
                shpTemplate = New SwVisioShape(visDoc.Pages(1).PageSheet)
            End If

            Dim IsWptFile As Boolean = False
            Dim IsDesignerSuiteFile As Boolean = False

            If Me.chkVisioDetermineFileType.Checked Then
                If WptVersion <> String.Empty Then
                    ' This is a WPT file based on the File Property "wptVersion" stored in the drawing

                    strModelNumber = shpDoc.GetCellStringValue("Prop._pHWModelNum")
                    strProfileName = shpDoc.GetCellStringValue("Prop._pHWProfilName")

                    ' The template fallback runs only when the document-sheet model number is
                    ' empty, and it then replaces the profile name as well.
                    If strModelNumber = String.Empty AndAlso Not (shpTemplate Is Nothing) Then
                        ' try to get from template
                        strModelNumber = shpTemplate.GetCellStringValue("User.HWModelNumber")
                        strProfileName = shpTemplate.GetCellStringValue("User.HWSCProfileName")
                    End If

                    qtFile.ExtendedProperties.SetParameterValue("FileType", "WorkPlace Tech Application")
                    qtFile.ExtendedProperties.SetParameterValue("WptVersion", WptVersion)
                    mlOutput.AddMessage("File Type set to 'WorkPlace Tech Application' (Version " & WptVersion & ")", SwMessageType.Information, 2, 0)

                    IsWptFile = True
                Else
                    ' Check the modules that exist

                    If SwVbe.ModuleExists(visDoc, "modDsDrawing") Then

                        qtFile.ExtendedProperties.SetParameterValue("FileType", "Designer Suite Drawing")
                        mlOutput.AddMessage("File Type set to 'Designer Suite Drawing'", SwMessageType.Information, 2, 0)
                        IsDesignerSuiteFile = True

                    Else
                        ' For a plain Visio drawing no FileType is written, so the stored type
                        ' stays as it was.
                        mlOutput.AddMessage("File Type set to 'Visio Drawing'", SwMessageType.Information, 2, 0)
                    End If
                End If
            End If

            ' Update the device properties
            Dim dev As VeltaLiaDeviceNode = tn.DataNode.CastToDeviceNode

            ' Device updates need three things: the file was classified as WPT in this same run,
            ' the box is checked, and the data node is a device.
            If IsWptFile AndAlso (Me.chkVisioUpdateWptDeviceProperties.Checked) AndAlso Not (dev Is Nothing) Then

                dev.PartManufacturerID.Value = "TAC"
                dev.PartNumber.Value = strModelNumber
                mlOutput.AddMessage("Part Number set to '" & strModelNumber & "'", SwMessageType.Information, 2, 0)

                ' The Neuron ID uses the same document-then-template fallback as the model number;
                ' an empty result is still written to the device.
                If dev.IsLonDevice Then
                    Dim NeuronID As String = shpDoc.GetCellStringValue("Prop._pHWNeuronID")
                    If NeuronID = String.Empty AndAlso Not (shpTemplate Is Nothing) Then
                        ' try to get from template
                        NeuronID = shpTemplate.GetCellStringValue("User.NeuronID")
                    End If
                    dev.CastToLonDevice.LonNeuronId.Value = NeuronID
                    mlOutput.AddMessage("Lon Neuron ID set to '" & NeuronID & "'", SwMessageType.Information, 2, 0)
                End If
            End If

            ' Stores the file's modified date, which ScanFiles compares on the next run to skip
            ' unchanged files. It is written for every file that opened, whatever its type and
            ' whether or not detection ran.
            qtFile.ExtendedProperties.SetParameterValue("TimeStampOfFileFromLastScan", qtFile.GetFileLastModifiedDate.ToString)
            visDoc.Close()
        End If
    End Sub
End Class
End Namespace
