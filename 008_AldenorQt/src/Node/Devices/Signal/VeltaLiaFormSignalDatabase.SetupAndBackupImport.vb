' Drives a signal database window for one signal system node. Initialize must run before the form
' is shown, because it stores the node that every property reads and creates the database
' connection that the visibility and tab handlers open and close. Importing a signal backup is a
' chain of steps: copy the chosen zip, extract it, copy in a blank project database, check its
' version, then load the DsList tables. Each step runs only if the one before it returned an empty
' error string. A second flow lists monitor screens that have no screen yet and creates screen
' nodes in the project graph for the ones the user selects.
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Windows.Forms

Namespace Node.Devices.Signal
Partial Public Class VeltaLiaFormSignalDatabase
    Inherits System.Windows.Forms.Form

#Region "Initialization"

    ''' <summary>
    ''' Backing store for the node this form edits; SignalSystemNode, SignalSystemManager and
    ''' SignalProjectTree all reach their objects through this value, so it must be set before any
    ''' of them is read.
    ''' </summary>
    Public Property QtNode() As VeltaLiaGraphNode
        Get
            Return mvarQtNode
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            mvarQtNode = value
        End Set
    End Property

    ''' <summary>
    ''' CType throws InvalidCastException if QtNode holds a graph node of another type, and yields
    ''' Nothing when QtNode has not been assigned.
    ''' </summary>
    Public ReadOnly Property SignalSystemNode() As VeltaLiaSignalSystemNode
        Get
            Return CType(QtNode, VeltaLiaSignalSystemNode)
        End Get
    End Property

    Private ReadOnly Property SignalSystemManager() As VeltaLiaSignalSystemManager
        Get
            Return SignalSystemNode.SignalSystemManager
        End Get
    End Property

    ''' <summary>
    ''' Read through the manager on every call rather than cached, so it follows whatever tree the
    ''' manager holds at that moment.
    ''' </summary>
    Private ReadOnly Property SignalProjectTree() As VeltaLiaSignalProjectTree
        Get
            Return SignalSystemNode.SignalSystemManager.ProjectTree
        End Get
    End Property

    Protected Property DataGridViewManager() As VeltaLiaDataGridViewManager
        Get
            Return mvarDataGridManager
        End Get
        Set(ByVal value As VeltaLiaDataGridViewManager)
            mvarDataGridManager = value
        End Set
    End Property

    ''' <summary>
    ''' Created in Initialize and held for the form's lifetime; the tab and visibility handlers open
    ''' it only while the Project Database tab is showing.
    ''' </summary>
    Private Property SignalDatabaseConnection() As Data.SwDbConnection
        Get
            Return mvarSignalDatabaseConnection
        End Get
        Set(ByVal value As Data.SwDbConnection)
            mvarSignalDatabaseConnection = value
        End Set
    End Property

    ''' <summary>
    ''' Closes the connection if one was made and clears the node's reference to this form. It also
    ''' detaches the two studio handlers added in Initialize, so the studio form's events no longer
    ''' hold or call this form once it is closed.
    ''' </summary>
    Private Sub VeltaLiaFormSignalDatabase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If SignalDatabaseConnection IsNot Nothing Then
            SignalDatabaseConnection.Close()
        End If
        SignalSystemNode.FormSignalDatabase = Nothing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub

    ''' <summary>
    ''' Hiding always closes the connection, with no Nothing check, so Initialize must already have
    ''' created it. Showing replays the tab handler with Nothing arguments, which it ignores, so the
    ''' connection reopens only if the Project Database tab is current.
    ''' </summary>
    Private Sub VeltaLiaFormSignalDatabase_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then
            SignalDatabaseConnection.Close()
        Else
            TabControl1_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The first record-panel column sizes to its content and the second takes all remaining width.
    ''' </summary>
    Private Sub frmVeltaLiaFormSignalDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        UpdateSignalBackupTab()

        tpanProjectTreeRecord.ColumnStyles.Clear()
        tpanProjectTreeRecord.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        tpanProjectTreeRecord.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))

    End Sub

    ''' <summary>
    ''' QtNode is assigned first because each call after it reaches the node through that property.
    ''' The lists are filled before the form's own connection exists. UpdateImportMonitorFileList
    ''' queries the manager's connection, not this one. The monitor screens tab is always removed,
    ''' while the screen reports tab is removed only when the conversion module is absent.
    ''' </summary>
    Public Sub Initialize(ByVal qtn As VeltaLiaGraphNode)

        QtNode = qtn

        ' A node named "North" gives the caption "North - Aldenor Studio".
        Text = qtn.Name.Value & " - Aldenor Studio"

        PopulateImportBackupFileList()
        UpdateImportMonitorFileList()
        LoadScreenListDataGridView()

        SignalDatabaseConnection = New Data.SwDbConnection(SignalSystemManager.SignalDatabaseFullPath)

        If Not VeltaLiaGlobals.Current.HasModuleSsNw8kConversion Then
            TabControl1.TabPages.Remove(tbpScreenReports)
        End If
        TabControl1.TabPages.Remove(tbpMonitorScreens)

        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub

    ''' <summary>
    ''' Closing the form here runs FormClosing, which releases the connection and detaches both
    ''' studio handlers.
    ''' </summary>
    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Close()
    End Sub

    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    End Sub

#End Region

#Region "Signal Backup"

    ''' <summary>
    ''' DefaultText is a Static local, so it keeps the label's designer text from the first call.
    ''' Later calls overwrite the label, and the designer text must still be there to pick from. The
    ''' Imported or NotImported part of that text is chosen by the surrounding tags. If the designer
    ''' text is empty, it is simply captured again on the next call.
    ''' </summary>
    Public Sub UpdateSignalBackupTab()

        Static DefaultText As String = String.Empty

        If DefaultText = String.Empty Then
            DefaultText = lblBlockDatabaseMessage.Text
        End If

        Dim SignalSystemManager As VeltaLiaSignalSystemManager = SignalSystemNode.SignalSystemManager
        ' Status is decided by WasSignalFolderImported. When it is not imported, the import group
        ' is usable and the reimport button is hidden. Once imported, the group is disabled until
        ' the user presses reimport.
        If Not SignalSystemNode.WasSignalFolderImported Then
            lblSigbackImportStatus.Text = "The Signal Backup HAS NOT BEEN imported"
            lblSigbackImportStatus.BackColor = Color.Gold
            lblBlockDatabaseMessage.Text = Global.Aldenor.Types.SwString.StrFindInsideDelimiters(DefaultText, "<NotImported>", "</NotImported>")
            btnReimportSignalBackup.Visible = False
            grpImportSignalBackup.Enabled = True
        Else
            lblSigbackImportStatus.Text = "The Signal Backup HAS BEEN imported"
            lblSigbackImportStatus.BackColor = Color.LightGreen
            lblBlockDatabaseMessage.Text = Global.Aldenor.Types.SwString.StrFindInsideDelimiters(DefaultText, "<Imported>", "</Imported>")
            btnReimportSignalBackup.Visible = True
            grpImportSignalBackup.Enabled = False
        End If

        pbImportStatus.Value = 0

    End Sub

    ''' <summary>
    ''' The connection stays open only while the Project Database tab is selected, and the project
    ''' tree grids load there only when the project list is still empty. The screen reports tab
    ''' leaves the connection as it is, and every other tab closes it.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab Is tbpProjectDatabase Then
            SignalDatabaseConnection.Open()
            If lbxProjectList.Items.Count = 0 Then
                LoadProjectTreeDataGridViews()
            End If
        ElseIf TabControl1.SelectedTab Is tbpScreenReports Then
            Exit Sub
        Else
            SignalDatabaseConnection.Close()
        End If
    End Sub

    ''' <summary>
    ''' Offers only files whose extension is ZIP. Because the extension is upper-cased first,
    ''' "Backup.Zip" also qualifies. The first match is preselected and the import button enabled.
    ''' With no matches the combo stays empty and the button keeps its current state.
    ''' </summary>
    Private Sub PopulateImportBackupFileList()
        Dim VeltaLiaFileList As VeltaLiaFileList = QtNode.GetFileList(True, "", "")

        cbxImportFileName.Items.Clear()
        For Each VeltaLiaFileNode As VeltaLiaFileNode In VeltaLiaFileList
            Dim Ext As String = Aldenor.IO.SwFile.FileSpecFileExt(VeltaLiaFileNode.Name.Value).ToUpper
            If Ext = "ZIP" Then
                cbxImportFileName.Items.Add(VeltaLiaFileNode.Name.Value)
            End If
        Next
        If cbxImportFileName.Items.Count > 0 Then
            cbxImportFileName.SelectedIndex = 0
            btnImportBackupFile.Enabled = True
        End If
    End Sub

    Private Sub cbxImportFileName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxImportFileName.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is chosen, which disables the import button.
        btnImportBackupFile.Enabled = (cbxImportFileName.SelectedIndex >= 0)
    End Sub

    ''' <summary>
    ''' Changes no files; it only re-enables the import group and hides itself. The overwrite
    ''' confirmation and the deletion of the old backup happen in btnImportBackupFile_Click.
    ''' </summary>
    Private Sub btnReimportSignalBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReimportSignalBackup.Click
        Dim Alert As String = "If you reimport the Signal Backup, you may lose changes that you made to the Screens and Project Database.  Refer to the Aldenor Studio User's Guide for more information."
        If MessageBox.Show(Alert, "Aldenor Studio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
            Exit Sub
        End If
        grpImportSignalBackup.Enabled = True
        btnReimportSignalBackup.Visible = False
    End Sub

    ''' <summary>
    ''' Any non-empty ErrorMessage ends the chain, and that first message is shown in one error box
    ''' after the hourglass is turned off. The existing backup zip is deleted only after the user
    ''' confirms with OK. Cancel leaves every file untouched.
    ''' </summary>
    Private Sub btnImportBackupFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportBackupFile.Click

        Dim DestinationPathAndFileName As String
        Dim ErrorMessage As String = String.Empty

        '' Delete the signal Backup file if it's already been imported
        If SignalSystemNode.WasSignalBackupImported Then
            Dim Alert As String = "If you reimport the Signal Backup, you may lose changes that you made to the Screens and Project Database.  Refer to the Aldenor Studio User's Guide for more information."
            If MessageBox.Show(Alert, "Overwrite the Signal Backup?", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
                Exit Sub
            End If
            IO.SwFile.FileDelete(SignalSystemNode.SignalBackupFullPath, False)
        End If

        SwForm.HourglassOn(Me)

        '' First, copy the Sigbak Zip file from Projects\ProjectX\Files to Projects\ProjectX\Signal\SigBak.zip
        Dim SourcePathAndFileName As String = IO.SwFile.FileSpecWithTrailingSlash(QtNode.GetFileSystemCurrentFolder) & CStr(cbxImportFileName.SelectedItem)
        DestinationPathAndFileName = SignalSystemNode.SignalBackupFullPath
        ErrorMessage = IO.SwFile.FileCopy(SourcePathAndFileName, DestinationPathAndFileName, True)
        If ErrorMessage = String.Empty Then

            '' Then, expand the Signal zip file from Projects\ProjectX\Signal\Sigbak.zip to Projects\ProjectX\Signal\Sigbak
            ErrorMessage = ExpandSignalBackupIntoFolder()
            If ErrorMessage = String.Empty Then

                '' Then, copy the Signal Project Database Template to Databases\ProjectX.mdb
                Dim DatabaseTemplateFullPath As String = IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\Templates\Databases\Signal Project Database Template.mdb"
                ' The template overwrites any existing project database. Its read-only flag is
                ' then cleared, so later writes to the copy are not blocked by an attribute
                ' carried over from the template.
                ErrorMessage = IO.SwFile.FileCopy(DatabaseTemplateFullPath, SignalSystemNode.SignalDatabaseFullPath(), True)
                ' ValidateDatabaseVersion runs only when the template copy succeeded, and its
                ' result becomes the next error to test.
                If ErrorMessage = String.Empty Then
                    IO.SwFile.FileSetReadOnly(SignalSystemNode.SignalDatabaseFullPath(), False)

                    '' Then, validate the Signal Project database because it may be older version than Aldenor Studio is expecting
                    ErrorMessage = SignalSystemManager.ValidateDatabaseVersion()
                End If
                ' The importer's message log, rendered as text, is used as the error string, so
                ' any rendered content makes the import count as failed.
                If ErrorMessage = String.Empty Then

                    '' Then, import the Block Scan Database tables into the Signal Project database
                    ErrorMessage = ImportDsList().GetMessageLog(False, vbCrLf, 0, True)
                End If
                ' On success, the monitor list is refreshed from the newly imported data before
                ' the tab status is recomputed.
                If ErrorMessage = String.Empty Then

                    UpdateImportMonitorFileList()

                    MessageBox.Show("Signal Backup Imported Successfully")

                    UpdateSignalBackupTab()
                End If

            End If
        End If

        ' Reached on every path that passed HourglassOn, including failures, so the cursor is
        ' restored before any error box appears.
        SwForm.HourglassOff(Me)

        If ErrorMessage <> String.Empty Then
            MessageBox.Show(ErrorMessage, "Signal Backup Import", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string on success. SignalFolderFullPath reports failure as an empty folder
    ''' path with its reason in ErrorMessage. An extraction error returns before this function's own
    ''' HourglassOff, leaving the caller's HourglassOff to restore the cursor.
    ''' </summary>
    Private Function ExpandSignalBackupIntoFolder() As String
        Dim ErrorMessage As String = String.Empty
        Dim SigBakFolder As String = SignalSystemNode.SignalFolderFullPath(True, ErrorMessage)
        If SigBakFolder = String.Empty Then
            Return ErrorMessage
        End If


        SwForm.HourglassOn(Me)

        Dim ZipFile As IO.SwZipFile = New IO.SwZipFile()
        ErrorMessage = ZipFile.ZipExtractToFolder(SignalSystemNode.SignalBackupFullPath(), SigBakFolder)
        If ErrorMessage <> String.Empty Then
            Return ErrorMessage
        End If

        SwForm.HourglassOff(Me)

        Return ErrorMessage

    End Function

    ''' <summary>
    ''' Closes the form's connection before the importer writes into the same project database file.
    ''' The returned collection starts and ends with information messages around whatever the
    ''' importer adds.
    ''' </summary>
    Private Function ImportDsList() As Global.Aldenor.Types.SwMessageCollection

        SignalDatabaseConnection.Close()

        Dim SourcePath As String = IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\Databases\Signal DsList Import"

        Dim MsgColl As Global.Aldenor.Types.SwMessageCollection = New Global.Aldenor.Types.SwMessageCollection

        MsgColl.AddMessage("Starting Import from Btreive", Global.Aldenor.Types.SwMessageType.Information, 0, 0)
        VeltaLiaSignalProjectImporter.ImportDsListFromBtrieve(SignalSystemNode.SignalFolderFullPath, SourcePath, SignalSystemNode.SignalDatabaseFullPath(), MsgColl)
        MsgColl.AddMessage("Completed Import from Btreive", Global.Aldenor.Types.SwMessageType.Information, 0, 0)

        Return MsgColl

    End Function

    Private Sub chkShowAllSsfFiles_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAllSsfFiles.CheckedChanged
        ' When this flag is set, toggling the checkbox does not rebuild the list.
        If Me.mvarShowAllSsfFile_CheckedChanged_Ignore Then
            Exit Sub
        End If
        UpdateImportMonitorFileList()
    End Sub

    ''' <summary>
    ''' Rebuilds the manager's monitor screen list, then shows only screens that have no QtScreen
    ''' yet. Each must also be in the file manager unless "show all" is checked. Clearing the list
    ''' drops any selection, so the import button state is recomputed at the end.
    ''' </summary>
    Private Sub UpdateImportMonitorFileList()
        Dim ErrorMessage As String = String.Empty
        SignalSystemManager.BuildMonitorScreenList(True)

        Dim SqlStatement As String = "SELECT * FROM DSLIST ORDER BY FileName"
        Dim DataTable As DataTable = SignalSystemManager.DatabaseConnection().ExecuteDataTable(SqlStatement, "DSLIST", ErrorMessage)

        lbxImportMonitorFileList.Items.Clear()

        For Each MonitorScreen As VeltaLiaSignalMonitorScreen In SignalSystemManager.MonitorScreens
            If MonitorScreen.QtScreen Is Nothing Then
                If MonitorScreen.IsInFileManager OrElse Me.chkShowAllSsfFiles.Checked Then
                    lbxImportMonitorFileList.Items.Add(MonitorScreen)
                End If
            End If
        Next

        EnableImportSelectedMonitorFilesButton()

    End Sub

#Region "Import Monitor File List"
    Private Sub EnableImportSelectedMonitorFilesButton(Optional ByVal e As ItemCheckEventArgs = Nothing)
        ' Enabled whenever at least one list row is selected.
        btnImportSelectedMonitorFiles.Enabled = (lbxImportMonitorFileList.SelectedIndices.Count > 0)
    End Sub

    Private Sub lbxImportMonitorFileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxImportMonitorFileList.SelectedIndexChanged
        EnableImportSelectedMonitorFilesButton()
    End Sub

    ''' <summary>
    ''' Adds to the current selection and never clears it. Sample screens and screens whose SSF file
    ''' was not found are left unselected.
    ''' </summary>
    Private Sub btnImportMonitorFilesSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportMonitorFilesSelectAll.Click
        For Index As Integer = 0 To lbxImportMonitorFileList.Items.Count - 1
            Dim msc As VeltaLiaSignalMonitorScreen = CType(Me.lbxImportMonitorFileList.Items(Index), VeltaLiaSignalMonitorScreen)
            If Not msc.IsSampleScreen Then
                If msc.SsfFileFound Then
                    lbxImportMonitorFileList.SetSelected(Index, True)
                End If
            End If
        Next
    End Sub

    Private Sub btnImportMonitorFilesUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportMonitorFilesUnselectAll.Click
        For Index As Integer = 0 To lbxImportMonitorFileList.Items.Count - 1
            lbxImportMonitorFileList.SetSelected(Index, False)
        Next
    End Sub

    ''' <summary>
    ''' Exits without a message if no screen container node or Screen stencil master is returned.
    ''' Otherwise it creates one screen node per selected item, adds each under the container, and
    ''' then refreshes the tree, this list and the screen grid.
    ''' </summary>
    Private Sub btnImportSelectedMonitorFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportSelectedMonitorFiles.Click
        Dim ErrorMessage As String = String.Empty

        Dim ContainerNode As VeltaLiaScreenContainerNode = Me.SignalSystemNode.GetScreenContainerNode(True)
        If ContainerNode Is Nothing Then
            Exit Sub
        End If

        Dim ProjectGraph As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph
        Dim StencilMasterList As VeltaLiaStencilMasterList = VeltaLiaStencilMasterList.GetStencilMasterList()

        Dim ScreenStencilMaster As VeltaLiaStencilMaster = StencilMasterList.StencilMasterDictionary("Screen")
        If ScreenStencilMaster Is Nothing Then
            Exit Sub
        End If

        '' Then, create a file node inside the project tree for each item selected by the user

        For Each lbi As Object In lbxImportMonitorFileList.SelectedItems

            Dim InterfaceScreen As VeltaLiaSignalMonitorScreen = CType(lbi, VeltaLiaSignalMonitorScreen)
            ' Items can still be selected by hand when their SSF file is missing, so they are
            ' skipped here.
            If Not InterfaceScreen.SsfFileFound Then
                Continue For
            End If

            Dim SignalMonitorFileNameWithoutExt As String = IO.SwFile.FileSpecWithoutExt(InterfaceScreen.SignalMonitorFileName)

            '' create the screen node
            Dim NewChildNode As VeltaLiaScreenNode
            ' The node name is the monitor file name without its extension, passed through
            ' CleanNodeName; "Boiler 1.ssf" starts from "Boiler 1". The description and
            ' SignalMonitorFileName keep the full file name. The screen type marks the node as a
            ' shadow of that monitor file.
            NewChildNode = DirectCast(ProjectGraph.CreateNode(ScreenStencilMaster, ErrorMessage), VeltaLiaScreenNode)
            NewChildNode.Name.Value = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(IO.SwFile.FileSpecWithoutExt(InterfaceScreen.SignalMonitorFileName), String.Empty)
            NewChildNode.Description.Value = "Gx Page Created from '" & InterfaceScreen.SignalMonitorFileName & "'"
            NewChildNode.SignalMonitorFileName.Value = InterfaceScreen.SignalMonitorFileName
            NewChildNode.ScreenType.Value = VeltaLiaScreenType.SignalMonitorFileShadow

            '' add the file to the screenList container node
            ContainerNode.AddChildNode(NewChildNode, VeltaLiaNodeMovePosition.None, Nothing)

        Next

        '' Refresh the tree so that the user can see the selected file item in the tree
        ContainerNode.Refresh()
        ' The container and the signal system node are expanded so the new screens are visible in
        ' the tree.
        ContainerNode.Expand(False)
        SignalSystemNode.Expand(False)

        ' Rebuilt after the nodes are created so the list and grid reflect the new screens.
        UpdateImportMonitorFileList()
        LoadScreenListDataGridView()

    End Sub

#End Region

#End Region

End Class
End Namespace
