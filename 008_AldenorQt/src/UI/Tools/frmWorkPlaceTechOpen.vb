' Lets the user pick WorkPlace Tech application drawings found under a source tree node, copies
' them and their associated files into a working folder, and writes a project file that WorkPlace
' Tech opens. Initialize must run first: it checks the shared controller, records the root node
' and tree type, scans for drawings and fills the checked list view. The open button builds the
' folder, starts the project file, finds the running process and saves a control file so the
' controller can poll for its exit. The export button builds the same folder elsewhere without
' starting anything.
Imports Aldenor.IO
Imports Aldenor.Xml
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.UI.Application

Namespace UI.Tools
Public Class frmWorkPlaceTechOpen
    ''' <summary>
    ''' List row for one application file, keeping the tree node the file was found under and the
    ''' root that its displayed path is measured from.
    ''' </summary>
    Private Class ApplicationFileListViewItem
        Inherits ListViewItem

        Public Property TreeNode() As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
            Get
                Return Me.mvarTreeNode
            End Get
            Set(ByVal value As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode)
                Me.mvarTreeNode = value
            End Set
        End Property
        Public Property QtNode() As VeltaLiaGraphNode
            Get
                Return Me.mvarQtNode
            End Get
            Set(ByVal value As VeltaLiaGraphNode)
                Me.mvarQtNode = value
            End Set
        End Property
        Public Property FileNode() As VeltaLiaFileNode
            Get
                Return Me.mvarFileNode
            End Get
            Set(ByVal value As VeltaLiaFileNode)
                Me.mvarFileNode = value
            End Set
        End Property
        ''' <summary>
        ''' Uses the owning tree node's data node when that node is itself a device; otherwise falls
        ''' back to the stored field.
        ''' </summary>
        Public ReadOnly Property DeviceNode() As VeltaLiaDeviceNode
            Get
                If Me.TreeNode.DataNode.NodeType.Value = VeltaLiaGraphNodeType.Device Then
                    Return Me.TreeNode.DataNode
                Else
                    Return Me.mvarDeviceNode
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns an empty string rather than Nothing when there is no device, so the Device Name
        ''' column always gets text.
        ''' </summary>
        Public ReadOnly Property DeviceName() As String
            Get
                If Me.DeviceNode IsNot Nothing Then
                    Return Me.DeviceNode.Name.Value
                Else
                    Return String.Empty
                End If
            End Get
        End Property
        Public Property RelativeRootTreeNode() As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
            Get
                Return Me.mvarRelativeRootTreeNode
            End Get
            Set(ByVal value As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode)
                Me.mvarRelativeRootTreeNode = value
            End Set
        End Property

        ''' <summary>
        ''' A ListViewItem starts with one subitem for its own text, so adding three gives SubItems
        ''' 0 to 2 for the three columns; SubItems(0) is the item text shown under File Name.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Me.SubItems.AddRange(New String() {"", "", ""})
        End Sub
        ''' <summary>
        ''' Sets all three nodes before RefreshItem, because RefreshItem reads each of them.
        ''' </summary>
        Public Sub New(ByVal tnParent As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode, ByVal fnFile As VeltaLiaFileNode, ByVal tnRelativeRoot As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode)
            Me.New()

            Me.TreeNode = tnParent
            Me.FileNode = fnFile
            Me.RelativeRootTreeNode = tnRelativeRoot
            Me.RefreshItem()
        End Sub
        ''' <summary>
        ''' Fills the File Name, Device Name and Path columns, with Path measured from
        ''' RelativeRootTreeNode.
        ''' </summary>
        Public Sub RefreshItem()
            Me.SubItems(0).Text = Me.FileNode.GetFileName
            Me.SubItems(1).Text = Me.DeviceName
            Me.SubItems(2).Text = Me.TreeNode.GetPathByName(Me.RelativeRootTreeNode)
            ' Device rows use the device's own icon and all other rows use the Visio icon index
            ' found in Load, where -1 shows no image.
            If Me.DeviceNode IsNot Nothing Then Me.ImageIndex = Me.DeviceNode.DefaultImageIndex Else Me.ImageIndex = VisioFileIconImageIndex
        End Sub

        Private mvarTreeNode As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
        Private mvarQtNode As VeltaLiaGraphNode
        Private mvarFileNode As VeltaLiaFileNode
        Private mvarDeviceNode As VeltaLiaDeviceNode
        Private mvarRelativeRootTreeNode As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
    End Class

    ''' <summary>
    ''' Shared by every instance and set again each time a form loads.
    ''' </summary>
    Protected Shared VisioFileIconImageIndex As Int32 = -1

    Private mvarSourceRootTreeNode As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
    Public Property SourceRootTreeNode() As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
        Get
            Return Me.mvarSourceRootTreeNode
        End Get
        Set(ByVal value As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode)
            Me.mvarSourceRootTreeNode = value
        End Set
    End Property

    Private mvarTreeType As Aldenor.Qt.UI.Tree.VeltaLiaTreeType
    Public Property TreeType() As Aldenor.Qt.UI.Tree.VeltaLiaTreeType
        Get
            Return Me.mvarTreeType
        End Get
        Set(ByVal value As Aldenor.Qt.UI.Tree.VeltaLiaTreeType)
            Me.mvarTreeType = value
        End Set
    End Property


    ''' <summary>
    ''' Nothing when no project is open, so members that dereference it need a current project.
    ''' </summary>
    Public ReadOnly Property WptController() As VeltaLiaWorkPlaceTechController
        Get
            If VeltaLiaGlobals.Current.CurrentProject Is Nothing Then Return Nothing Else Return VeltaLiaGlobals.Current.CurrentProject.WorkPlaceTechController
        End Get
    End Property

    ''' <summary>
    ''' Returns False, leaving the form unprepared, when a WorkPlace Tech session is running or its
    ''' recapture is pending; otherwise prepares the list and returns True.
    ''' </summary>
    Public Function Initialize(ByVal tnSourceRootTreeNode As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode, ByVal intTreeType As Aldenor.Qt.UI.Tree.VeltaLiaTreeType, _
    ByVal boolRecursive As Boolean, Optional ByVal listFilesToSelect As Aldenor.Qt.Node.Files.VeltaLiaFileList = Nothing) As Boolean
        If Me.WptController.WptProcessIsRunning = True Then
            VeltaLiaMessageBox.ShowWarning("WorkPlace Tech is already running.  You must finish with the currently running instance before launching a new one.")
            Return False
        ElseIf Me.WptController.RecaptureIsPending Then
            VeltaLiaMessageBox.ShowWarning("It appears as if WorkPlace Tech shut down improperly.  Please review the following changes to determine if there are updated files.")
            Me.WptController.OnWtpProcessExited()
            Return False
        End If

        Me.SourceRootTreeNode = tnSourceRootTreeNode
        Me.TreeType = intTreeType
        ' Registers this form with the controller; FormClosing clears the link again.
        Me.WptController.WptOpenForm = Me

        ' Scans the source tree for Visio files before the list is built, so the files that
        ' AddApplicationFiles finds are current.
        Dim dlgForm As New Aldenor.Qt.UI.Node.Files.VeltaLiaFormFileScanner
        dlgForm.Initialize(Me.SourceRootTreeNode)
        dlgForm.AutoScanVisioFiles()

        ' Changing Checked raises chkRecursive_CheckedChanged, which already repopulates; the
        ' explicit call below also covers the case where the value does not change.
        Me.chkRecursive.Checked = boolRecursive

        Me.PopulateApplicationFilesListView(Me.TreeType)

        ' Population checks every row, so all rows are cleared first and only requested files are
        ' checked again.
        If listFilesToSelect IsNot Nothing Then
            Aldenor.Windows.Forms.SwListView.SetAllCheckedState(Me.lvApplicationFiles, False)
            For Each ali As ApplicationFileListViewItem In Me.lvApplicationFiles.Items
                For Each fn As VeltaLiaFileNode In listFilesToSelect
                    ' Matches by name without regard to case, so a requested "Ahu1.VSD" checks a
                    ' row named "ahu1.vsd".
                    If fn.Name.Value.ToLower = ali.FileNode.Name.Value.ToLower Then ali.Checked = True
                Next
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Restores the saved form size and sets up the list view's images, details view and sort
    ''' arrows.
    ''' </summary>
    Private Sub frmWorkPlaceTechOpen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Aldenor.Windows.Forms.SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile)

        Me.lvApplicationFiles.SmallImageList = VeltaLiaGlobals.Current.CurrentProject.NodeImageList
        Me.lvApplicationFiles.FormatListView(View.Details, True, False)
        Me.lvApplicationFiles.FormatSetSortingArrows()

        ' IndexOfKey gives -1 when the image list has no image with that key.
        VisioFileIconImageIndex = Me.lvApplicationFiles.SmallImageList.Images.IndexOfKey("Visio_File_Icon")

    End Sub

    ''' <summary>
    ''' Saves the form size and detaches the form from the controller if a project is still open.
    ''' </summary>
    Private Sub frmWorkPlaceTechOpen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Aldenor.Windows.Forms.SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile)

        If Me.WptController IsNot Nothing Then
            Me.WptController.WptOpenForm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Enables the open button whatever rows are checked.
    ''' </summary>
    Private Sub EnableDisableControls()
        Me.btnOpenWorkPlaceTech.Enabled = True
    End Sub

    Private Sub lvApplicationFiles_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvApplicationFiles.ItemChecked
        Me.EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list, because the recursive flag decides which tree nodes are walked.
    ''' </summary>
    Private Sub chkRecursive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRecursive.CheckedChanged
        SwForm.HourglassOn(Me)
        Me.PopulateApplicationFilesListView(Me.TreeType)
        SwForm.HourglassOff(Me)
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        SwForm.HourglassOn(Me)
        Aldenor.Windows.Forms.SwListView.SetAllCheckedState(Me.lvApplicationFiles, True)
        EnableDisableControls()
        SwForm.HourglassOff(Me)
    End Sub

    Private Sub btnUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnselectAll.Click
        SwForm.HourglassOn(Me)
        Aldenor.Windows.Forms.SwListView.SetAllCheckedState(Me.lvApplicationFiles, False)
        EnableDisableControls()
        SwForm.HourglassOff(Me)
    End Sub

    ''' <summary>
    ''' Returns the first selected row, or Nothing when no row is selected.
    ''' </summary>
    Private Function SelectedApplicationFileListViewItem() As ApplicationFileListViewItem
        If Me.lvApplicationFiles.SelectedItems.Count = 0 Then Return Nothing Else Return Me.lvApplicationFiles.SelectedItems(0)
    End Function

    ''' <summary>
    ''' Rebuilds the columns and rows from SourceRootTreeNode, walking the tree in the way that
    ''' matches the tree type.
    ''' </summary>
    Public Sub PopulateApplicationFilesListView(ByVal intTreeType As Aldenor.Qt.UI.Tree.VeltaLiaTreeType)
        Me.lvApplicationFiles.BeginUpdate()
        ' Clear removes the columns as well as the items, so the three columns are added again
        ' below.
        Me.lvApplicationFiles.Clear()
        Me.lvApplicationFiles.Columns.Clear()

        Dim col As ColumnHeader
        col = Me.lvApplicationFiles.Columns.Add("File Name", 130, HorizontalAlignment.Left)
        col = Me.lvApplicationFiles.Columns.Add("Device Name", 200)
        col = Me.lvApplicationFiles.Columns.Add("Path", 200)

        ' Without a root node the list keeps only its column headers.
        If Me.SourceRootTreeNode Is Nothing Then Exit Sub
        Select Case intTreeType
            Case Aldenor.Qt.UI.Tree.VeltaLiaTreeType.SystemTree
                Me.PopulateApplicationFilesListViewFromSystemTree(Me.SourceRootTreeNode)
            Case Aldenor.Qt.UI.Tree.VeltaLiaTreeType.NetworkTree
                Me.PopulateApplicationFilesListViewFromNetworkTree(Me.SourceRootTreeNode)
            Case Else
                System.Diagnostics.Debugger.Break()
        End Select

        ' Widens the Path column to fit its text, then sorts by file name.
        Me.lvApplicationFiles.AutoResizeColumn(2, ColumnHeaderAutoResizeStyle.ColumnContent)
        Me.lvApplicationFiles.SortByColumn(0)
        Me.lvApplicationFiles.EndUpdate()
        ' Every new row starts checked.
        Aldenor.Windows.Forms.SwListView.SetAllCheckedState(Me.lvApplicationFiles, True)
        Me.EnableDisableControls()
    End Sub

    ''' <summary>
    ''' A Computer root adds only its own files; any other node type adds nothing.
    ''' </summary>
    Public Sub PopulateApplicationFilesListViewFromSystemTree(ByVal tnNode As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode)
        'Recursively adds the application files of the folders in the tree node to the list view.

        Select Case tnNode.DataNode.NodeType.Value
            Case VeltaLiaGraphNodeType.Folder
                'Add files to list
                Me.AddApplicationFiles(tnNode)

                'If the user wants us to be recursive and if there are children, call step into them
                For Each tnChild As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode In tnNode.Nodes
                    ' Child computers are always entered, whatever the recursive flag; child
                    ' folders are entered only when it is checked. Other child types are skipped.
                    Select Case tnChild.DataNode.NodeType.Value
                        Case VeltaLiaGraphNodeType.Folder
                            If Me.chkRecursive.Checked Then PopulateApplicationFilesListViewFromSystemTree(tnChild)
                        Case VeltaLiaGraphNodeType.Computer
                            PopulateApplicationFilesListViewFromSystemTree(tnChild)
                    End Select
                Next
            ' A computer adds its files here, and its children are not visited.
            Case VeltaLiaGraphNodeType.Computer
                'Add files to list
                Me.AddApplicationFiles(tnNode)
        End Select
    End Sub

    ''' <summary>
    ''' Adds the files of every node, device or not, and walks down to children only when the
    ''' recursive box is checked.
    ''' </summary>
    Public Sub PopulateApplicationFilesListViewFromNetworkTree(ByVal tnNode As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode)
        Dim gn As VeltaLiaGraphNode = tnNode.DataNode.CastToGraphNode
        ' Both branches make the same call, so the node's type does not change what is added.
        If gn.NodeType.Value = VeltaLiaGraphNodeType.Device Then
            Me.AddApplicationFiles(tnNode)
        Else
            'Add files to list
            Me.AddApplicationFiles(tnNode)
        End If

        If Me.chkRecursive.Checked Then
            For Each tnChild As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode In tnNode.Nodes
                Me.PopulateApplicationFilesListViewFromNetworkTree(tnChild)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds one row per file of the node that is a WorkPlace Tech application.
    ''' </summary>
    Private Sub AddApplicationFiles(ByVal tnNode As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode)
        ' Asks the node for its files matching "*.vsd"; the file-type test below then keeps only
        ' application drawings.
        Dim flApplicationFiles As VeltaLiaFileList = tnNode.DataNode.GetFileList(True, "*.vsd", "")
        For Each fnApplicationFile As VeltaLiaFileNode In flApplicationFiles
            ' Each row gets the form's source root as its relative root, so its Path column is
            ' measured from the tree node the form was opened on.
            If fnApplicationFile.GetFileType(Nothing) = "WorkPlace Tech Application" Then
                Dim itmApplicationFile As New ApplicationFileListViewItem(tnNode, fnApplicationFile, Me.SourceRootTreeNode)
                Me.lvApplicationFiles.Items.Add(itmApplicationFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every checked file is copied into one folder under its bare file name, so two checked files
    ''' with the same name would land on the same path.
    ''' </summary>
    Private Function CheckForDuplicates() As String
        'Loops through each application file to verify that it does not exist ,more than once.  If there are no
        'problems, this function returns a zero-length string.  Otherwise, an error description is returned.
        Dim iv As ApplicationFileListViewItem
        Dim strThis As String
        Dim listFileNames As New List(Of String)
        Dim listDupes As New List(Of String)
        Dim listOriginalCapsions As New List(Of String)
        Dim outString As System.Text.StringBuilder

        ' Example: checked rows "a.vsd", "A.VSD", "b.vsd", "a.vsd" leave "a.vsd" and "b.vsd" in
        ' the seen list and record "A.VSD" once as the caption, since later repeats of a name
        ' already reported are ignored.
        For Each iv In Me.lvApplicationFiles.CheckedItems
            strThis = iv.FileNode.GetFileName.ToLower
            If listFileNames.Contains(strThis) Then
                If Not listDupes.Contains(strThis) Then
                    listOriginalCapsions.Add(iv.FileNode.GetFileName)
                    listDupes.Add(strThis)
                End If
            Else
                listFileNames.Add(strThis)
            End If
        Next

        ' Lists the recorded captions after the heading, separated by ", ".
        If listOriginalCapsions.Count > 0 Then
            outString = New System.Text.StringBuilder
            outString.Append("The following Application File Names are selected more than once: ")
            outString.Append(listOriginalCapsions(0))
            For i As Int32 = 1 To listOriginalCapsions.Count - 1
                outString.Append(", " & listOriginalCapsions(i))
            Next
            Return outString.ToString
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Fills strWtpFolder with the checked applications and their associated files and saves the
    ''' project file. It builds the control document and returns its root through xmlSsControl
    ''' without saving it. Returns an empty string on success or an error message.
    ''' </summary>
    Private Function CreateWorkPlaceTechProject(ByVal strWtpFolder As String, ByRef xmlSsControl As System.Xml.XmlElement) As String
        Dim strThisError As String = String.Empty
        Dim strProjectFile As String
        Dim xmlKey As System.Xml.XmlElement
        Dim xmlProjectDoc As System.Xml.XmlDocument
        Dim xmlApplications As System.Xml.XmlElement
        Dim xmlApplication As System.Xml.XmlElement
        Dim xmlControlDoc As System.Xml.XmlDocument
        Dim xmlNodes As System.Xml.XmlElement
        Dim xmlNode As System.Xml.XmlElement
        Dim strFiles As String()
        Dim strFile As String

        ' The duplicate check comes before the hourglass is turned on; callers turn it off in
        ' their own cleanup.
        strThisError = Me.CheckForDuplicates
        If strThisError <> String.Empty Then Return strThisError

        SwForm.HourglassOn(Me)
        ' Clears read-only and deletes every file already in the folder, so only this run's files
        ' remain.
        strFiles = SwDirectory.DirectoryGetFiles(strWtpFolder)
        For Each strFile In strFiles
            SwFile.FileSetReadOnly(strFile, False)
            SwFile.FileDelete(strFile, False)
        Next

        ' The project file's name must match the one btnOpenWorkPlaceTech_Click starts.
        strProjectFile = strWtpFolder & "\WorkPlace Tech Project.wtp"
        xmlProjectDoc = New System.Xml.XmlDocument
        xmlKey = SwXml.CreateElementNode(xmlProjectDoc, "Project")
        xmlProjectDoc.AppendChild(xmlKey)

        xmlApplications = SwXml.CreateChildElementNode(xmlKey, "Applications")

        ' The control document records which tree node and file each copied file came from; the
        ' open button later adds the process details and saves it.
        xmlControlDoc = New System.Xml.XmlDocument
        xmlSsControl = SwXml.CreateElementNode(xmlControlDoc, "SsControl")
        xmlControlDoc.AppendChild(xmlSsControl)
        SwXml.SetAttributeValue(xmlSsControl, "Application", "WorkPlaceTech", True)
        xmlNodes = SwXml.CreateChildElementNode(xmlSsControl, "Nodes")
        ' RootQtnid holds the identifier of the form's source root node.
        SwXml.SetAttributeValue(xmlSsControl, "RootQtnid", Me.SourceRootTreeNode.DataNode.QTNID.Value.ToString, True)

        Dim dtStartDownload As DateTime = DateTime.Now
        Dim intTotalFiles As Int32 = 0
        Dim lngTotalSize As Int64 = 0
        ' Only files whose sync status is NeedsDownload or Shadowed count toward the logged file
        ' count and size.
        For Each apf As ApplicationFileListViewItem In Me.lvApplicationFiles.CheckedItems
            Select Case apf.FileNode.GetFileSynchStatus.Value
                Case VeltaLiaFileSyncStatus.NeedsDownload, VeltaLiaFileSyncStatus.Shadowed
                    intTotalFiles += 1
                    lngTotalSize += apf.FileNode.GetFileSize
            End Select

            ' The copy runs only when EnsureLatestVersion returns True, and a non-empty
            ' strThisError after either step ends the whole build with a message naming the file.
            If apf.FileNode.EnsureLatestVersion(strThisError, False, Nothing, False) Then strThisError = SwFile.FileCopy(apf.FileNode.FileFullPath, strWtpFolder & "/" & apf.FileNode.GetFileName, True)
            If strThisError <> String.Empty Then
                strThisError = "Unable to download file " & apf.FileNode.Name.Value & ": " & strThisError
                Return strThisError
            End If

            ' Associated files are copied into the same folder with the same error handling, but
            ' no XML entry is written for them.
            Dim listExtraFiles As VeltaLiaFileList = Aldenor.Qt.Node.SoftwareFiles.VeltaLiaSoftwareFile.GetAssociatedFileList(apf.TreeNode, apf.FileNode, "WorkPlace Tech Application")
            For Each fn As VeltaLiaFileNode In listExtraFiles
                Select Case fn.GetFileSynchStatus.Value
                    Case VeltaLiaFileSyncStatus.NeedsDownload, VeltaLiaFileSyncStatus.Shadowed
                        intTotalFiles += 1
                        lngTotalSize += fn.GetFileSize
                End Select

                If fn.EnsureLatestVersion(strThisError, False, Nothing, False) Then strThisError = SwFile.FileCopy(fn.FileFullPath, strWtpFolder & "/" & fn.GetFileName, True)
                If strThisError <> String.Empty Then
                    strThisError = "Unable to download file " & fn.Name.Value & ": " & strThisError
                    Return strThisError
                End If
            Next

            ' Each logged transfer uses the start time and totals gathered since the loop began,
            ' so the counts grow with every application.
            Dim dtEndDownload As DateTime = DateTime.Now()
            If VeltaLiaGlobals.Current.LogFileTransfers Then
                Dim tx As Aldenor.Qt.Server.VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer
                tx.LogFileTransfer(VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "FileDownload", dtStartDownload, dtEndDownload, intTotalFiles, lngTotalSize)
            End If

            ' Adds the application to the project file and records its file name, source node
            ' identifier and file identifier in the control document.
            xmlApplication = SwXml.CreateChildElementNode(xmlApplications, "Application")
            SwXml.SetAttributeValue(xmlApplication, "AppPath", apf.FileNode.GetFileName, True)
            xmlNode = SwXml.CreateChildElementNode(xmlNodes, "Node")
            SwXml.SetAttributeValue(xmlNode, "FileName", apf.FileNode.GetFileName, True)
            SwXml.SetAttributeValue(xmlNode, "Qtnid", apf.TreeNode.DataNode.QTNID.Value.ToString, True)
            SwXml.SetAttributeValue(xmlNode, "FileId", apf.FileNode.FileId.Value.ToString, True)
        Next

        ' Only the project document is saved here.
        strThisError = SwXml.Save(xmlProjectDoc, strProjectFile)
        If strThisError <> String.Empty Then Return strThisError

        Return strThisError
    End Function

    ''' <summary>
    ''' Builds the project in the controller's WorkPlace Tech folder, launches it, and hands the
    ''' running process to the controller.
    ''' </summary>
    Private Sub btnOpenWorkPlaceTech_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenWorkPlaceTech.Click
        Dim strError As String = String.Empty
        Dim pThisProcess As Process = Nothing
        Dim pProcesses As Process()

        ' Uses the same folder name as CreateWorkPlaceTechProject when building the project file
        ' path.
        Dim strWtpFolder As String = Me.WptController.WorkPlaceTechFolder(False)
        Dim strProjectFile As String = strWtpFolder & "\WorkPlace Tech Project.wtp"

        Dim xmlSsControl As System.Xml.XmlElement = Nothing
        strError = Me.CreateWorkPlaceTechProject(strWtpFolder, xmlSsControl)
        If strError <> String.Empty Then GoTo CleanUpAndExit

        Try
            Debug.WriteLine(Now & " Launching WPT")
            pThisProcess = System.Diagnostics.Process.Start(strProjectFile)
        Catch ex As Exception
            strError = "Unable to start WorkPlace Tech: " & ex.Message
            pThisProcess = Nothing
            GoTo CleanUpAndExit
        End Try

        ' When Process.Start gives no process or the started process ends within 30 seconds, the
        ' first running process named VISIO is adopted; if the started process is still running
        ' after 30 seconds, that counts as a failed start.
        If pThisProcess Is Nothing OrElse pThisProcess.WaitForExit(30000) Then
            pThisProcess = Nothing
            pProcesses = Process.GetProcessesByName("VISIO")
            If pProcesses.Length > 0 Then
                pThisProcess = pProcesses(0)
                pThisProcess.EnableRaisingEvents = True
            Else
                strError = "There seems to have been a problem with WorkPlace Tech starting up.  Please shut it down and try again."
                pThisProcess = Nothing
                GoTo CleanUpAndExit
            End If
        Else
            strError = "There seems to have been a problem with WorkPlace Tech starting up.  Please shut it down and try again."
            pThisProcess = Nothing
            GoTo CleanUpAndExit
        End If

        ' Saves the process id and start time with the control data so the controller can
        ' recognise the same process later.
        SwXml.SetAttributeValue(xmlSsControl, "ProcessID", pThisProcess.Id.ToString, True)
        SwXml.SetAttributeValue(xmlSsControl, "StartTimeTicks", pThisProcess.StartTime.Ticks.ToString, True)
        strError = SwXml.Save(xmlSsControl.OwnerDocument, Me.WptController.WorkPlaceTechControlFileFullPath)
        If strError <> String.Empty Then GoTo CleanUpAndExit

' The controller's process is always replaced, with Nothing after a failure; polling starts and
' the form closes only when a process was found.
CleanUpAndExit:
        SwForm.HourglassOff(Me)
        Me.WptController.WtpProcess = pThisProcess
        If pThisProcess IsNot Nothing Then
            Me.WptController.StartPollingForWptExit()
            Me.Close()
        End If
        VeltaLiaMessageBox.ShowError(strError)
    End Sub

    ''' <summary>
    ''' Builds the same project in a "WorkPlace Tech Project" subfolder of a chosen folder without
    ''' launching it or saving control data.
    ''' </summary>
    Private Sub btnExportWorkPlaceTech_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportWorkPlaceTech.Click
        Dim strError As String = String.Empty

        Dim strFolderSel As String = Aldenor.IO.SwDirectory.DirectorySelectionDialog(Me, "Select a Folder to Export To", My.Computer.FileSystem.SpecialDirectories.Desktop)
        If strFolderSel = String.Empty Then Exit Sub

        Dim xmlSsControl As System.Xml.XmlElement
        ' Any files already in this subfolder are deleted when the project is built.
        Dim strWtpFolder As String = Aldenor.IO.SwFile.FileSpecWithTrailingSlash(strFolderSel) & "WorkPlace Tech Project"
        strError = Aldenor.IO.SwDirectory.DirectoryEnsureExists(strWtpFolder)
        If strError <> String.Empty Then GoTo ShowResult

        xmlSsControl = Nothing
        ' The returned control element is not used by the export.
        strError = Me.CreateWorkPlaceTechProject(strWtpFolder, xmlSsControl)
        If strError <> String.Empty Then GoTo ShowResult

' Turns off the hourglass that CreateWorkPlaceTechProject turned on, then reports the folder or
' the error.
ShowResult:
        SwForm.HourglassOff(Me)
        If strError = String.Empty Then
            Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowMessage("The WorkPlace Tech Project was created in '" & strWtpFolder & "'")
        Else
            Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(strError)
        End If

    End Sub

End Class
End Namespace
