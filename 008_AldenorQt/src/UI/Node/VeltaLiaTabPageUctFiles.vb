Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.IO
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Windows.Forms

Namespace UI.Node
Public Partial Class VeltaLiaTabPageUctFiles
    Inherits VeltaLiaPropertyPageUserControl
    Implements Application.IVeltaLiaMenuContext

#Region " Module Level Variables "

    Private mvarTabManager As VeltaLiaPropertyTabManager
    Private lvFileList_LastColumnClicked As Integer
    Private mvarRecursive As Boolean = False
    Private mvarLocationWidth As Integer = 100
    Private mvarIsEditing As Boolean = False
    Private mvarFileServerImageList As New Aldenor.IO.FileSystemImageList
    Private mvarFileWatcher As System.IO.FileSystemWatcher
    Private mvarActiveTab As String = String.Empty

    Private mvarFswEventOccured As Boolean
    Private mvarFswTimer As System.Windows.Forms.Timer

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.pnlFileProperties.ImageList = VeltaLiaGlobals.Current.CurrentProject.NodeImageList

        Me.TabManager = New VeltaLiaPropertyTabManager
        Me.TabManager.ParentContainer() = Me.pnlFileProperties
        Me.TabManager.SetTabControl(Me.tcProperties)
        Me.TabManager.DeveloperMode = VeltaLiaGlobals.Current.DeveloperMode

        Me.lvFiles.SmallImageList = Me.mvarFileServerImageList.SmallImageList
        ' This overrides the FullRowSelect value set by the designer.
        Me.lvFiles.FullRowSelect = False
        Me.lvFiles.FormatSetSortingArrows()

        'Add the data types
        With Me.lvFiles.ColumnTypes
            ' The keys 0 to 6 follow the designer's column order: name, status, location, size,
            ' date, type, description.
            .Add(0, Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.StringType)
            .Add(1, Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.StringType)
            .Add(2, Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.StringType)
            .Add(3, Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.IntegerType)
            .Add(4, Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.DateTimeType)
            .Add(5, Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.StringType)
            .Add(6, Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.StringType)
        End With

        ' Widths are loaded before the ColumnWidthChanged handler is attached, so loading them
        ' does not write them straight back to the ini file.
        Me.LoadColumnWidthsFromIniFile()
        AddHandler lvFiles.ColumnWidthChanged, AddressOf lvFiles_ColumnWidthChanged

    End Sub

#End Region


#Region " Module Level Methods"
    Protected Overrides Sub ClearControl()
        'Clear the List View List.
        Me.lvFiles.Items.Clear()
        Me.TabManager.Clear()

        ' -1 means no column clicked, which makes the next LoadFiles sort by name.
        Me.lvFiles.LastColumnClicked = -1
        Me.lvFiles.ClearHeaderImages()
    End Sub
#End Region

#Region "   public and Protected Attributes and Properties"

    Protected Property TabManager() As VeltaLiaPropertyTabManager
        Get
            Return Me.mvarTabManager
        End Get
        Set(ByVal Value As VeltaLiaPropertyTabManager)
            Me.mvarTabManager = Value
        End Set
    End Property

    Public Shadows Property QtNode() As VeltaLiaGraphNode
        Get
            Return CType(MyBase.QtNode, VeltaLiaGraphNode)
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            MyBase.QtNode = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the file of the first selected item only, or Nothing when nothing is selected.
    ''' </summary>
    Private ReadOnly Property SelectedFileNode() As VeltaLiaFileNode
        Get
            Dim itSelected As ListViewItem
            Dim qtFile As VeltaLiaFileNode

            If Me.lvFiles.SelectedItems.Count = 0 Then
                Return Nothing
            Else
                itSelected = CType(Me.lvFiles.SelectedItems.Item(0), ListViewItem)
                If itSelected IsNot Nothing Then
                    qtFile = CType(itSelected.Tag, VeltaLiaFileNode)
                    Return qtFile
                Else
                    Return Nothing
                End If
            End If
        End Get
    End Property

    Private Property FileWatcher() As System.IO.FileSystemWatcher
        Get
            Return Me.mvarFileWatcher
        End Get
        Set(ByVal Value As System.IO.FileSystemWatcher)
            Me.mvarFileWatcher = Value
        End Set
    End Property

    Private Property ShowSynchStatusColumn() As Boolean
        Get
            Return Me.lvFiles.Columns.Contains(Me.colSynchStatus)
        End Get
        Set(ByVal Value As Boolean)

            If Value Then
                'Add the column if it is not there
                If Me.lvFiles.Columns.Contains(Me.colSynchStatus) Then Exit Property
                Me.lvFiles.Columns.Insert(1, Me.colSynchStatus)
                If Me.colSynchStatus.Tag IsNot Nothing Then
                    Me.colSynchStatus.Width = CInt(Me.colSynchStatus.Tag)
                End If
                ' Existing items were built for the old column layout, and AddOrUpdateFile
                ' addresses subitems by position. They must be cleared so that LoadFiles rebuilds
                ' them.
                Me.lvFiles.Items.Clear()
            Else
                'Remove the column if it is there
                If Not Me.lvFiles.Columns.Contains(Me.colSynchStatus) Then Exit Property
                ' We set the tag for this column so that it can be retrieved later
                ' if the column is reinserted (to maintain its width).
                ' This relies on the fact that the column Width is always positive.
                ' If it were possible to have a width of -1, then a different way 
                ' of retreiving the width would have to be used 
                Me.colSynchStatus.Tag = Me.colSynchStatus.Width
                'Reset column widths
                Me.lvFiles.Columns.Remove(Me.colSynchStatus)
                Me.lvFiles.Items.Clear()
            End If
        End Set
    End Property

    Private Property ShowFileLocationColumn() As Boolean
        Get
            Return Me.lvFiles.Columns.Contains(Me.colFileLocation)
        End Get
        Set(ByVal Value As Boolean)

            If Value Then
                'Add the column if it is not there
                If Me.lvFiles.Columns.Contains(Me.colFileLocation) Then Exit Property
                ' The location column sits right after the status column when that column is
                ' shown: index 2 with the status column, index 1 without it.
                Me.lvFiles.Columns.Insert(1 + Global.Aldenor.Types.SwInteger.IIf(ShowSynchStatusColumn, 1, 0), Me.colFileLocation)
                If Me.colFileLocation.Tag IsNot Nothing Then
                    Me.colFileLocation.Width = CInt(Me.colFileLocation.Tag)
                End If
                Me.lvFiles.Items.Clear()
            Else
                'Remove the column if it is there
                If Not Me.lvFiles.Columns.Contains(Me.colFileLocation) Then Exit Property
                ' We set the tag for this column so that it can be retrieved later
                ' if the location column is reinserted (to maintain its width).
                ' This relies on the fact that the column Width is always positive.
                ' If it were possible to have a width of -1, then a different way 
                ' of retreiving the width would have to be used 
                Me.colFileLocation.Tag = Me.colFileLocation.Width
                'Reset column widths
                Me.lvFiles.Columns.Remove(Me.colFileLocation)
                Me.lvFiles.Items.Clear()
            End If
        End Set
    End Property

#End Region

#Region "Public Event Methods"

    ''' <summary>
    ''' The status column is shown unless sync status viewing is off while the network is available,
    ''' or the project is local only. LoadFiles then sets the column again with its own condition.
    ''' </summary>
    Public Overrides Function LoadPageFromNode() As String

        ' Set whether the file synch status column is shown
        Me.ShowSynchStatusColumn = Not ((Not VeltaLiaGlobals.Current.ViewFileSyncStatus AndAlso VeltaLiaGlobals.Current.NetworkAvailable) OrElse Me.QtNode.ParentProject.ProjectLocale = VeltaLiaProjectLocale.LocalOnly)

        'Clear the List View List.
        Me.chkRecursive.Checked = False
        Me.lvFiles.Items.Clear()

        Me.QtNode.FileManager.RefreshList()
        LoadFiles()

        ' The handlers are attached after the first RefreshList call, so a refresh raised during
        ' that call does not cause a second load.
        AddHandler Me.QtNode.FileManager.FileListRefreshed, AddressOf Me.FileListRefreshed
        AddHandler Me.QtNode.Name.ValueChanged, AddressOf Me.QtNode_NameChanged

        Me.InitializeFileWatcher()

        Return String.Empty

    End Function

    Private Sub QtNode_NameChanged(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        ' Closing first sets FileWatcher to Nothing. InitializeFileWatcher then builds a new
        ' watcher with the folder for the new name instead of re-enabling the old one.
        Me.CloseFileWatcher()
        Me.InitializeFileWatcher()
    End Sub

    Private Sub FileListRefreshed(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.LoadFiles()
    End Sub

    ''' <summary>
    ''' Merges the node's files into the list instead of rebuilding it. Known files are updated in
    ''' place, new ones are added in one batch, and rows whose file was not seen are removed. Does
    ''' nothing when QtNode is Nothing.
    ''' </summary>
    Private Function LoadFiles() As String

        Dim boolIsEmpty As Boolean = (Me.QtNode Is Nothing)

        If Not boolIsEmpty Then

            ' Set the control to show the file syncstatus column if it should be visible
            Me.ShowSynchStatusColumn = VeltaLiaGlobals.Current.ViewFileSyncStatus AndAlso Me.QtNode.ParentProject.ProjectLocale <> VeltaLiaProjectLocale.LocalOnly

            ' Set the control to show the file location column if it should be visible
            Me.ShowFileLocationColumn = Me.chkRecursive.Checked

            Me.lvFiles.BeginUpdate()

            ' Without child items the location column is given zero width.
            ' chkRecursive_CheckedChanged stores the previous width in mvarLocationWidth.
            If Not Me.mvarRecursive Then
                Me.colFileLocation.Width = 0
            End If

            ' Add the current file list
            Dim qtFileListDictionary As New Dictionary(Of String, VeltaLiaFileList)
            Me.QtNode.GetFileListDictionary(Me.mvarRecursive, "", qtFileListDictionary)

            ' Figure out the total number of files
            Dim boolShowProgress As Boolean = False
            Dim intTotalFileCount As Integer = 0
            For Each strLocation As String In qtFileListDictionary.Keys
                intTotalFileCount += qtFileListDictionary(strLocation).Count
            Next strLocation
            Dim frmProgress As New VeltaLiaProgressForm
            frmProgress.Initialize(False)
            frmProgress.Text = "Files"
            frmProgress.MainProgressMaximum = qtFileListDictionary.Keys.Count
            ' The progress form appears only for more than 50 files spread over more than one
            ' location. For 60 files in one location only the wait cursor shows. For 60 files over
            ' three locations the form is shown.
            If intTotalFileCount > 50 AndAlso qtFileListDictionary.Keys.Count > 1 Then
                frmProgress.ShowOnTop()
            ElseIf intTotalFileCount > 50 Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                System.Windows.Forms.Application.DoEvents()
            End If

            Dim ascWorkFiles As New List(Of String)

            ' Add the file list (if it is not already present)
            Me.lvFiles.ColumnSortingDisabled = True
            Me.lvFiles.ListViewItemSorter = Nothing
            Dim listToAdd As New List(Of ListViewItem)
            For Each strLocation As String In qtFileListDictionary.Keys

                ' Update the progress bar
                frmProgress.IncrementMainProgress()
                frmProgress.MainMessage = "Adding files for: " & strLocation
                System.Windows.Forms.Application.DoEvents()

                Dim qtFileList As VeltaLiaFileList = qtFileListDictionary(strLocation)
                For Each qtFileNode As VeltaLiaFileNode In qtFileList
                    If frmProgress.Abort Then
                        ' If the box was checked, unchecking it fires chkRecursive_CheckedChanged,
                        ' which reloads without child items. The jump then skips the orphan
                        ' removal and the total.
                        Me.chkRecursive.Checked = False
                        GoTo LoadFilesExit
                    Else
                        ' Deleted files are never added to ascWorkFiles, so any row still showing
                        ' one is removed as an orphan below.
                        If qtFileNode.FileStatus.Value <> VeltaLiaFileStatus.DeletedFile Then
                            Dim itemForQtFile As ListViewItem = Me.AddOrUpdateFile(qtFileNode, strLocation, False)
                            ' An item that already belongs to the list has a ListView. Only newly
                            ' created, detached items are collected for AddRange.
                            If itemForQtFile.ListView Is Nothing Then
                                listToAdd.Add(itemForQtFile)
                            End If
                            ascWorkFiles.Add(itemForQtFile.Name)
                        End If
                    End If
                Next qtFileNode
            Next strLocation
            Me.lvFiles.Items.AddRange(listToAdd.ToArray)

            ' Orphans are collected first and removed afterwards because removing rows inside the
            ' For Each over Items would change the collection being enumerated.
            Dim ascFilesToRemove As New List(Of ListViewItem)

            ' Remove any orphan files from the list
            For Each itFile As ListViewItem In Me.lvFiles.Items
                If Not ascWorkFiles.Contains(itFile.Name) Then
                    ascFilesToRemove.Add(itFile)
                    Dim qtFileNode As VeltaLiaFileNode = CType(itFile.Tag, VeltaLiaFileNode)
                    ' Detaches the handlers attached in AddOrUpdateFile so a removed file no
                    ' longer updates the list.
                    RemoveHandler qtFileNode.DisplayTextChanged, AddressOf Me.File_PropertiesChanged
                    RemoveHandler qtFileNode.Description.ValueChanged, AddressOf Me.File_PropertiesChanged
                    RemoveHandler qtFileNode.ExtendedProperties.ValueChanged, AddressOf Me.File_PropertiesChanged
                End If
            Next itFile
            For Each itFile As ListViewItem In ascFilesToRemove
                Me.lvFiles.Items.Remove(itFile)
            Next itFile

            Dim lngTotalFileSize As Long = 0
            For Each itFile As ListViewItem In Me.lvFiles.Items
                If itFile.Tag IsNot Nothing Then
                    Dim qtFileNode As VeltaLiaFileNode = CType(itFile.Tag, VeltaLiaFileNode)
                    lngTotalFileSize += qtFileNode.GetFileSize
                End If
            Next itFile
            Me.lblTotalFileSize.Text = "Total File Size: " & Global.Aldenor.Types.SwString.StrFormatByteCount(lngTotalFileSize) & " (" & Global.Aldenor.Types.SwString.StrPlural("file", Me.lvFiles.Items.Count, "s") & ")"

            'Sort the list view by file name
            Me.lvFiles.ColumnSortingDisabled = False
            ' A column the user has clicked keeps its sort. Only an unsorted list, with -1 as set
            ' by ClearControl, is sorted by name.
            If Me.lvFiles.LastColumnClicked = -1 Then Me.lvFiles.SortByColumn(0)

            ' Start File Watcher Service
            Me.InitializeFileWatcher()

' Reached both after a normal load and after an abort. EndUpdate balances the BeginUpdate above.
LoadFilesExit:
            If frmProgress IsNot Nothing Then frmProgress.Close()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
            Me.lvFiles.EndUpdate()
        End If

        Return String.Empty
    End Function

    Private Function SynchStatusColor(ByVal intSynchStatus As VeltaLiaFileSyncStatus) As Color
        Select Case intSynchStatus
            Case Is = VeltaLiaFileSyncStatus.NewFile
                Return Color.Black
            Case Is = VeltaLiaFileSyncStatus.NewFileNotTracked
                Return Color.Gray
            Case Is = VeltaLiaFileSyncStatus.UpToDate
                Return Color.Black
            Case Is = VeltaLiaFileSyncStatus.NeedsDownload
                Return Color.Goldenrod
            Case Is = VeltaLiaFileSyncStatus.NeedsUpload
                Return Color.Red
            Case Is = VeltaLiaFileSyncStatus.Shadowed
                Return Color.Blue
            Case Else
                Return Color.Black
        End Select
    End Function
    Private Function AddOrUpdateFile(ByVal qtFile As VeltaLiaFileNode, Optional ByVal strLocation As String = "", Optional ByVal boolUpdateOnly As Boolean = False) As ListViewItem
        Dim itFile As ListViewItem

        Dim strFullFileName As String = qtFile.GetFileKey
        Dim strFileSize As String = Global.Aldenor.Types.SwString.StrFormatByteCountKB(qtFile.GetFileSize) & " KB"
        Dim strLastModifiedDate As String = qtFile.GetFileLastModifiedDate.ToString(Global.Aldenor.Types.SwDate.DateTimeFormat)
        Dim strFileType As String = qtFile.GetFileType(Me.mvarFileServerImageList)
        Dim strDescription As String = qtFile.Description.Value

        Dim intStartingColumnIndex As Integer = 0

        ' Items are matched by their Name, which holds the file key. The same key always updates
        ' one row in place instead of adding a second one.
        If Me.lvFiles.Items.ContainsKey(strFullFileName) Then
            ' The file has already been added to the list, 
            ' so just update it.
            Dim intItemIndex As Integer = Me.lvFiles.Items.IndexOfKey(strFullFileName)
            itFile = Me.lvFiles.Items(intItemIndex)

            'Update the information for this item
            itFile.Text = qtFile.Name.Value
            If Me.ShowSynchStatusColumn Then
                itFile.SubItems(1).Text = qtFile.GetFileSynchStatus.Description
                itFile.SubItems(1).ForeColor = Me.SynchStatusColor(qtFile.GetFileSynchStatus.Value)
                itFile.UseItemStyleForSubItems = False
                intStartingColumnIndex += 1
            End If
            ' Subitem positions shift with the optional columns. With both the status and location
            ' columns shown, size is subitem 3, date 4, type 5 and description 6. With neither
            ' shown, size is subitem 1.
            If Me.ShowFileLocationColumn Then
                ' The property-change handlers pass an empty location, so an update from them
                ' leaves the existing location text as it is.
                If strLocation <> String.Empty Then
                    itFile.SubItems(1 + intStartingColumnIndex).Text = strLocation
                End If
                intStartingColumnIndex += 1
            End If
            itFile.SubItems(1 + intStartingColumnIndex).Text = strFileSize
            itFile.SubItems(2 + intStartingColumnIndex).Text = strLastModifiedDate
            itFile.SubItems(3 + intStartingColumnIndex).Text = strFileType
            itFile.SubItems(4 + intStartingColumnIndex).Text = strDescription
            itFile.Tag = qtFile
        Else
            ' The file hasn't been added to the list yet.
            If boolUpdateOnly Then
                ' We aren't adding new files to the list, 
                ' therefore just exit.
                Return Nothing
            Else
                ' Instantiate and add the item.
                itFile = New ListViewItem(qtFile.Name.Value)
                itFile.Name = strFullFileName
                If Me.ShowSynchStatusColumn Then
                    itFile.SubItems.Add(qtFile.GetFileSynchStatus.Description)
                    itFile.SubItems(1).Text = qtFile.GetFileSynchStatus.Description
                    itFile.SubItems(1).ForeColor = Me.SynchStatusColor(qtFile.GetFileSynchStatus.Value)
                    itFile.UseItemStyleForSubItems = False
                End If
                If Me.ShowFileLocationColumn Then
                    itFile.SubItems.Add(strLocation)
                End If
                itFile.SubItems.Add(strFileSize)
                itFile.SubItems.Add(strLastModifiedDate)
                itFile.SubItems.Add(strFileType)
                itFile.SubItems.Add(strDescription)
                itFile.Tag = qtFile

                'Load the file icon and listen for changes
                itFile.ImageIndex = Me.mvarFileServerImageList.GetTheFileIconIndex(qtFile.FileFullPath)
                AddHandler qtFile.DisplayTextChanged, AddressOf Me.File_PropertiesChanged
                AddHandler qtFile.Description.ValueChanged, AddressOf Me.File_PropertiesChanged
                AddHandler qtFile.ExtendedProperties.ValueChanged, AddressOf Me.File_PropertiesChanged
            End If
        End If

        Return itFile
    End Function

    ''' <summary>
    ''' The file properties page is saved first. If it fails, the node's files are not saved and the
    ''' error names the node.
    ''' </summary>
    Public Overrides Function SavePageToNode() As String
        ' This function just saves the page to the node, and not the node 
        ' and page to the database.

        ' Establish local variables
        Dim strError As String = String.Empty

        'Save the file properties tab if needed
        If Me.TabManager.IsDirty Then
            If Not Me.TabManager.SaveActivePage Then
                strError = "Unable to save file properties for file " & Me.QtNode.Name.Value
                Return strError
            End If
        End If

        ' SaveFiles runs only when the list has at least one file.
        If Me.lvFiles.Items.Count > 0 Then
            strError = Me.QtNode.FileManager.SaveFiles
            If strError <> String.Empty Then Return strError
        End If

        Return strError
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

    Public Overrides Function IsPageDirty() As Boolean
        ' Any non-empty list counts as dirty, so SavePageToNode always reaches SaveFiles while
        ' files are listed.
        Return (Me.TabManager.IsDirty OrElse Me.lvFiles.Items.Count > 0)
    End Function

    Public Overrides Sub HideControl()
        Me.CloseFileWatcher()
        ' Without this handler a file list refresh while the tab is hidden would reload the list.
        RemoveHandler Me.QtNode.FileManager.FileListRefreshed, AddressOf Me.FileListRefreshed
        RemoveHandler Me.QtNode.Name.ValueChanged, AddressOf Me.QtNode_NameChanged
    End Sub

#End Region

#Region "   Event Handlers and Methods for Keeping Files View Current"

    ''' <summary>
    ''' Creates the watcher and its timer only when the node's folder exists. Otherwise FileWatcher
    ''' stays Nothing, which is why every caller tests it before use. An existing watcher is only
    ''' re-enabled and keeps its old path.
    ''' </summary>
    Private Sub InitializeFileWatcher()
        ' Make Sure the folder exists before trying to watch it
        If Aldenor.IO.SwDirectory.DirectoryExists(Me.QtNode.GetFileSystemCurrentFolder()) Then

            If Me.FileWatcher IsNot Nothing Then
                Me.FileWatcher.EnableRaisingEvents = True
            Else
                ' Set up the file watcher object
                Me.FileWatcher = New System.IO.FileSystemWatcher
                Me.FileWatcher.Path = Me.QtNode.GetFileSystemCurrentFolder
                ' IncludeSubdirectories keeps its default of False, so only this node's own folder
                ' is watched, even when child items are shown.
                Me.FileWatcher.NotifyFilter = System.IO.NotifyFilters.FileName Or System.IO.NotifyFilters.Attributes Or System.IO.NotifyFilters.LastWrite Or System.IO.NotifyFilters.LastAccess
                AddHandler Me.FileWatcher.Created, AddressOf Me.FileWatcher_EventHandler
                AddHandler Me.FileWatcher.Changed, AddressOf Me.FileWatcher_EventHandler
                'Deleted is handled so that the list is updated when a file is deleted from the folder.
                AddHandler Me.FileWatcher.Deleted, AddressOf Me.FileWatcher_EventHandler
                AddHandler Me.FileWatcher.Renamed, AddressOf Me.FileWatcher_EventHandlerRenamed
                ' Raises the events on the control's UI thread, so the handlers can touch the
                ' timer and the list directly.
                Me.FileWatcher.SynchronizingObject = Me
                Me.FileWatcher.EnableRaisingEvents = True

                Me.mvarFswTimer = New System.Windows.Forms.Timer
                Me.mvarFswTimer.Interval = 750
                Me.mvarFswTimer.Enabled = False
                AddHandler Me.mvarFswTimer.Tick, AddressOf Me.FswTimer_Tick
            End If
        End If
    End Sub

    'Both of these functions wait for a second or so and then 
    ' reload if a file in the current folder is created changed
    ' or deleted
    Private Sub FswTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.mvarFswEventOccured Then
            ' If there is more than one event pending the
            ' .Enabled flag and mvarEventOcured are just left alone, but a new tick
            ' is set if not yet started and the timer started
            Me.mvarFswEventOccured = False
            Me.mvarFswTimer.Enabled = True
        ElseIf Me.mvarFswTimer.Enabled Then
            Me.mvarFswTimer.Enabled = False
            Me.mvarFswTimer.Stop()
            ' Refresh List
            Me.QtNode.FileManager.RefreshList()
        End If
    End Sub

    Private Sub FileWatcher_EventHandler(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs)
        ' If we are downloading a file for synch,
        ' then do not update the list until the
        ' file is properly downloaded.
        If e.Name.StartsWith("_~") Then
            Exit Sub
        End If
        FileWatcherEventOccured()
    End Sub

    ''' <summary>
    ''' RenamedEventArgs.Name is the new name. A rename from a "_~" name to a normal name therefore
    ''' still triggers a refresh once a download completes.
    ''' </summary>
    Private Sub FileWatcher_EventHandlerRenamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs)
        ' If we are downloading a file for synch,
        ' then do not update the list until the
        ' file is properly downloaded.
        If e.Name.StartsWith("_~") Then
            Exit Sub
        End If
        FileWatcherEventOccured()
    End Sub

    ''' <summary>
    ''' Relies on mvarFswTimer existing. InitializeFileWatcher creates the timer together with the
    ''' watcher, and only that watcher routes events here.
    ''' </summary>
    Private Sub FileWatcherEventOccured()
        ' Start a timer ticking if it is not already running
        ' so that the lvFiles will be updated about a second
        ' from now.  Otherwise if it is running, then just 
        ' set a flag to make sure the no-work-to-do event
        ' seen if/when a tick does occur gets corrected
        If Me.mvarFswTimer.Enabled Then
            Me.mvarFswEventOccured = True
        Else
            Me.mvarFswTimer.Enabled = True
        End If
    End Sub

    Private Sub CloseFileWatcher()
        If Me.FileWatcher IsNot Nothing Then
            RemoveHandler Me.FileWatcher.Created, AddressOf Me.FileWatcher_EventHandler
            RemoveHandler Me.FileWatcher.Changed, AddressOf Me.FileWatcher_EventHandler
            RemoveHandler Me.FileWatcher.Deleted, AddressOf Me.FileWatcher_EventHandler
            RemoveHandler Me.FileWatcher.Renamed, AddressOf Me.FileWatcher_EventHandlerRenamed
            Me.FileWatcher.EnableRaisingEvents = False
            Me.FileWatcher.Dispose()
            Me.FileWatcher = Nothing
        End If
        If Me.mvarFswTimer IsNot Nothing Then
            Me.mvarFswTimer.Enabled = False
            Me.mvarFswTimer.Stop()
            RemoveHandler Me.mvarFswTimer.Tick, AddressOf Me.FswTimer_Tick
            Me.mvarFswTimer.Dispose()
            Me.mvarFswTimer = Nothing
        End If
    End Sub

    Private Sub File_PropertiesChanged(ByVal sender As Object, ByVal e As Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        ' The changed property's owner set belongs to the file node. The update never adds a row,
        ' because boolUpdateOnly is True.
        Dim qtFile As VeltaLiaFileNode = CType(e.NewValue.OwnerNodeProperty.OwnerSet.Owner, VeltaLiaFileNode)
        Me.AddOrUpdateFile(qtFile, String.Empty, True)
    End Sub

    Private Sub File_PropertiesChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'handles DisplayTextChanged
        Dim qtFile As VeltaLiaFileNode = CType(sender, VeltaLiaFileNode)
        Me.AddOrUpdateFile(qtFile, String.Empty, True)
    End Sub

#End Region

#Region "   Event Handlers and Methods for lvFiles Events and Setting The Active TaskMenu"

    Private Sub lvFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFiles.SelectedIndexChanged
        ' The properties panel is hidden, so the selection does not need to be pushed to it.
        If Me.spFileContainer.Panel2Collapsed Then Exit Sub

        If Me.lvFiles.SelectedItems.Count <> 1 Then
            ' If more than one item or no item is selected, then
            ' there will be nothing to show in the properties container;
            Me.lvFiles.BeginUpdate()
            ' Remembers the tab open for the last single file, so the same tab opens when a single
            ' file is selected again.
            Me.mvarActiveTab = Me.TabManager.ActiveTabName
            Me.TabManager.ClearCurrentNode(False, String.Empty)
            Me.lvFiles.Focus()
            Me.lvFiles.EndUpdate()
        Else
            Dim qtFile As VeltaLiaFileNode = Me.SelectedFileNode
            If qtFile IsNot Nothing Then
                'automatically provide properties for the selected file
                Me.lvFiles.BeginUpdate()
                If mvarActiveTab <> String.Empty Then qtFile.ActiveTab = mvarActiveTab
                Me.TabManager.SetCurrentNode(qtFile, String.Empty, Nothing)
                Me.lvFiles.Focus()
                Me.lvFiles.EndUpdate()
            End If
        End If

    End Sub

    Private Sub lvFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFiles.DoubleClick

        If Me.lvFiles.SelectedItems.Count <> 1 Then Exit Sub

        ' lvFiles.DoubleClick is being used to open a file.
        Dim qtFile As VeltaLiaFileNode = Me.SelectedFileNode
        If qtFile IsNot Nothing Then
            Me.OpenFile(qtFile)
        End If

    End Sub

#End Region

#Region "   Event Handlers and Methods for Buttons Common to all Information Centers"

    Private Sub chkRecursive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRecursive.CheckedChanged
        mvarRecursive = chkRecursive.Checked
        ' The location width is saved when unchecking and restored when checking. LoadFiles then
        ' adds or removes the column.
        If mvarRecursive Then
            Me.colFileLocation.Width = Me.mvarLocationWidth
        Else
            Me.mvarLocationWidth = Me.colFileLocation.Width
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        LoadFiles()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
    End Sub

#End Region

#Region "   Event Handlers and Methods for lvFiles.LabelEdit"

    Private Sub lvFiles_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvFiles.BeforeLabelEdit
        Me.mvarIsEditing = True
    End Sub

    Private Sub lvFiles_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvFiles.AfterLabelEdit
        ' label edit is used to rename files.
        Me.mvarIsEditing = False

        ' User canceled label edit;
        If e.Label Is Nothing Then Exit Sub

        ' Get the file node for the selected item;
        Dim itFile As ListViewItem = Me.lvFiles.Items(e.Item)
        Dim qtFile As VeltaLiaFileNode = CType(itFile.Tag, VeltaLiaFileNode)

        ' Disable listening for create/change events
        ' from the file watcher, if the file is
        ' published than it is being renamed locally,
        ' so we do not want to signal new versions.
        If Me.FileWatcher IsNot Nothing Then Me.FileWatcher.EnableRaisingEvents = False

        'Rename the file (calling the method on the file node will rename the file on disk)
        qtFile.Name.Value = e.Label
        If qtFile.Name.ErrorMessage <> String.Empty Then
            Application.VeltaLiaMessageBox.ShowError("Unable to rename the file: " & qtFile.Name.ErrorMessage)
        End If

        'If the text value entered is not the name of the file, then cancel label edit.
        If qtFile.Name.Value <> e.Label Then
            e.CancelEdit = True
        Else
            Me.QtNode.FileManager.RefreshList()
        End If

        ' Enable lisetening for create/change events
        ' from the file watcher.
        If Me.FileWatcher IsNot Nothing Then
            Me.FileWatcher.EnableRaisingEvents = True
        End If
    End Sub

#End Region

#Region "   Event Handlers and Methods for Panel Properties"

    Private Sub pnlFileProperties_CloseClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlFileProperties.CloseClick
        Me.spFileContainer.Panel2Collapsed = True
    End Sub

#End Region
    
#Region " "

    Private Sub lvFiles_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvFiles.MouseUp
        If e.Button = MouseButtons.Right Then
            Dim itAtMouseLoc As ListViewItem
            itAtMouseLoc = Me.lvFiles.GetItemAt(e.X, e.Y)
            Dim ctMenu As New ContextMenu

            If itAtMouseLoc IsNot Nothing Then
                ContextMenuAddItem(ctMenu, "Open")
                ContextMenuAddItem(ctMenu, "Open With...")

                If Me.QtNode.ParentProject.WorkConnected Then
                    'determine the synch status of the selected items
                    Dim qtSynchStatus As VeltaLiaFileSyncStatus = GetSelectedFilesSynchStatus()
                    ' Mixed statuses give Unknown, so neither the download entry nor the ignore
                    ' entry is offered for such a selection.
                    Select Case qtSynchStatus
                        Case VeltaLiaFileSyncStatus.NewFileNotTracked, _
                        VeltaLiaFileSyncStatus.NeedsDownload
                            ContextMenuAddSeperator(ctMenu)
                            ContextMenuAddItem(ctMenu, "Download Latest")
                        Case VeltaLiaFileSyncStatus.UpToDate, _
                        VeltaLiaFileSyncStatus.NeedsUpload
                            ContextMenuAddSeperator(ctMenu)
                            ContextMenuAddItem(ctMenu, "Ignore Changes")
                    End Select
                End If

                ContextMenuAddSeperator(ctMenu)
                ContextMenuAddItem(ctMenu, "Cut")
                ContextMenuAddItem(ctMenu, "Copy")
                ContextMenuAddSeperator(ctMenu)
                ContextMenuAddItem(ctMenu, "Delete")
                ContextMenuAddItem(ctMenu, "Rename")

                If lvFiles.SelectedItems.Count = 1 Then
                    ContextMenuAddSeperator(ctMenu)
                    ContextMenuAddItem(ctMenu, "Properties")
                    ContextMenuAddItem(ctMenu, "Previous Versions")
                End If
            Else
                ' Click on empty area
                If Me.CanPaste Then
                    ContextMenuAddItem(ctMenu, "Paste")
                End If
                If Me.QtNode.ParentProject.WorkConnected Then
                    ContextMenuAddItem(ctMenu, "Refresh List...")
                    ContextMenuAddItem(ctMenu, "Download All Files...")
                End If
            End If

            If ctMenu.MenuItems.Count > 0 Then
                ctMenu.Show(Me.lvFiles, New System.Drawing.Point(e.X + 1, e.Y + 1))
            End If

        End If
    End Sub

    ''' <summary>
    ''' The text is also stored in Tag, and ContextMenu_OnClick dispatches on Tag. A label must
    ''' match a Case there exactly to do anything.
    ''' </summary>
    Protected Sub ContextMenuAddItem(ByVal ctMenu As ContextMenu, _
                                     ByVal strItem As String)
        Dim deContextMenu_OnClickEventHandler As New EventHandler(AddressOf Me.ContextMenu_OnClick)
        Dim miNew As MenuItem = New MenuItem(strItem, deContextMenu_OnClickEventHandler)
        miNew.Tag = strItem
        ctMenu.MenuItems.Add(miNew)
    End Sub

    Protected Sub ContextMenuAddSeperator(ByVal ctMenu As ContextMenu)
        Dim miNew As MenuItem = New MenuItem
        ' A MenuItem whose text is "-" is drawn as a separator.
        miNew.Text = "-"
        ctMenu.MenuItems.Add(miNew)
    End Sub

    Public Overridable Sub ContextMenu_OnClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim miClicked As MenuItem                           ' Menu item that was clicked
        Dim strMenu As String                               ' Menu item text

        'Check to see if we can retrieve the clicked menu item 
        miClicked = CType(sender, MenuItem)
        strMenu = CStr(miClicked.Tag)
        Select Case strMenu
            Case "Open"
                OpenFile(SelectedFileNode)
            Case "Open With..."
                OpenFile(SelectedFileNode, True)
            Case "Download Latest"
                DownloadLatest()
            Case "Ignore Changes"
                IgnoreChanges()
            Case "Cut"
                PerformCut()
            Case "Copy"
                PerformCopy()
            Case "Paste"
                Dim strError As String = PerformPaste()
                If strError <> String.Empty Then
                    Application.VeltaLiaMessageBox.ShowError(strError)
                End If
            Case "Delete"
                PerformDelete()
            Case "Rename"
                Rename()
            Case "Properties"
                ShowProperties()
            Case "Previous Versions"
                ShowPreviousVersions()
            Case "Refresh List..."
                RefreshFilesIndex()
            Case "Download All Files..."
                DownloadAllFiles()
            Case "Check Dates"
                CheckDates()
        End Select

    End Sub

    Private Sub CheckDates()
        Dim qtFile As VeltaLiaFileNode = SelectedFileNode
        Dim datCurrentFileTimeStamp As DateTime = qtFile.GetFileLastModifiedDate()
        Dim datOriginalTimeStamp As DateTime = qtFile.OriginalModifiedLT.Value
        Dim strCheckDates As String = String.Empty
        strCheckDates = "Current File Time Stamp: " & datCurrentFileTimeStamp.ToString & vbCrLf
        strCheckDates += "Original Modified Time Stamp: " & datOriginalTimeStamp.ToString & vbCrLf & vbCrLf
        strCheckDates += "Current File Utc: " & datCurrentFileTimeStamp.ToUniversalTime.ToString & vbCrLf
        strCheckDates += "Original Utc: " & datOriginalTimeStamp.ToUniversalTime.ToString & vbCrLf & vbCrLf
        strCheckDates += "Current Utc Windows File Time: " & CStr(datCurrentFileTimeStamp.ToFileTimeUtc()) & vbCrLf
        strCheckDates += "Original Utc Windows File Time: " & CStr(datOriginalTimeStamp.ToFileTimeUtc()) & vbCrLf & vbCrLf
        strCheckDates += "Current From File Time: " & DateTime.FromFileTimeUtc(datCurrentFileTimeStamp.ToFileTimeUtc).ToString
        Application.VeltaLiaMessageBox.ShowMessage(strCheckDates)
    End Sub

    Private Function GetSelectedFilesSynchStatus() As VeltaLiaFileSyncStatus
        ' Returns the Synchstatus value of the selected items IF the
        ' selected items agree.  If the synchstatus of the selected items
        ' does not agree, then this function returns VeltaLiaFileSyncStatus.Unknown
        ' If no items are selected, then this function also returns
        ' VeltaLiaFileSyncStatus.Unknown
        If Me.SelectedFileNode Is Nothing Then
            Return VeltaLiaFileSyncStatus.Unknown
        Else
            Dim qtSynchStatus As VeltaLiaFileSyncStatus = Me.SelectedFileNode.GetFileSynchStatus.Value
            ' Index 0 is the item already read through SelectedFileNode, so the loop compares the
            ' rest against it.
            For intIndex As Integer = 1 To lvFiles.SelectedItems.Count - 1
                Dim qtFile As VeltaLiaFileNode = CType(lvFiles.SelectedItems(intIndex).Tag, VeltaLiaFileNode)
                If qtFile.GetFileSynchStatus.Value <> qtSynchStatus Then
                    Return VeltaLiaFileSyncStatus.Unknown
                End If
            Next intIndex
            Return qtSynchStatus
        End If
    End Function

    Public Sub OpenFile(ByVal qtFile As VeltaLiaFileNode, Optional ByVal boolUseOpenWithDialog As Boolean = False)
        ' This method does 'late binding' for certain file types (concerto
        ' suite estimate, WorkPlace Tech project or application, etc) so 
        ' that forms in the concerto project do not have to be compiled as
        ' part of the studio.  This prevents a circular reference between
        ' the nodes project and the concerto project.

        ' Download the latest version of the file before opening.

        Dim strError As String = String.Empty
        ' The latest version is fetched before any type-specific handling. If that fails, nothing
        ' is opened.
        If Not qtFile.EnsureLatestVersion(strError, False, Nothing, True) Then
            Application.VeltaLiaMessageBox.ShowError("Unable to open file: " & strError)
            Exit Sub
        End If

        ' Determine file type based on extensions
        Dim strFileType As String = qtFile.GetFileType(Nothing)

        ' These type strings are compared exactly with the result of GetFileType. An unmatched
        ' type falls through to the default open.
        If strFileType = "WorkPlace Tech Project" Then
            Application.VeltaLiaMessageBox.ShowWarning("WorkPlace Tech Projects cannot be open from here.  You should use the 'Tools->Open WorkPlace Tech' menu command to open them instead.  Refer to the User's Guide for more information.")
            Exit Sub
        ElseIf strFileType = "Designer Suite Project" Then
            Me.QtNode.ParentProject.DesignerSuiteController.OpenDesignerSuiteFile(Me.QtNode, qtFile)
        ElseIf strFileType = "Concerto Suite Estimate" Then
            Dim frmConcertoFile As New VeltaLiaFormConcertoOpenInfo
            frmConcertoFile.Initialize(Me.QtNode, qtFile)
            frmConcertoFile.ShowDialog()
        ElseIf strFileType = "Visio Drawing" Then
            If boolUseOpenWithDialog Then
                OpenFileDefault(qtFile, boolUseOpenWithDialog)
            Else
                Select Case qtFile.GetFileType(Nothing)
                    Case "Designer Suite Drawing"
                    Case Else
                        OpenFileDefault(qtFile, boolUseOpenWithDialog)
                End Select
            End If
        ElseIf strFileType = "WorkPlace Tech Application" Then
            Dim frmOpen As New VeltaLiaFormWptFileOpenOptions
            Select Case frmOpen.ShowDialog()
                Case DialogResult.Cancel
                    Exit Sub
                ' Yes opens the file with WorkPlace Tech and No opens it with the Windows default.
                Case DialogResult.Yes 'VeltaLiaFormWptFileOpenOptions.vbSwOpenFileWithWpt
                    OpenFileWpt(qtFile)
                Case DialogResult.No      ' VeltaLiaFormWptFileOpenOptions.vbSwOpenFileWithWindows
                    OpenFileDefault(qtFile, boolUseOpenWithDialog)
            End Select
        ElseIf strFileType = "Prometheus System" Then
            If boolUseOpenWithDialog Then
                ' open with not supported on Prometheus Scenario files;
                OpenFileDefault(qtFile, boolUseOpenWithDialog)
            Else
                ' Prometheus only available on System nodes
                If Me.QtNode.NodeType.Value <> VeltaLiaGraphNodeType.System Then
                    strError = "Unable to start Prometheus: Prometheus only available on System nodes"
                    GoTo OpenFileExit
                End If

                ' Get handle to Prometheus System Node
                Dim qtEngineeringSystemNode As Engineering.VeltaLiaSystemNode = CType(Me.QtNode, Engineering.VeltaLiaSystemNode)

                ' Find the right prometheus to open the scenario with
                Dim qtPsc As Prometheus.VeltaLiaPrometheusSystemCatalog = Prometheus.VeltaLiaPrometheus.SystemCatalog(strError)
                If qtPsc Is Nothing Then
                    strError = "Unable to start Prometheus: No Prometheus Systems found"
                    GoTo OpenFileExit
                End If
                Dim qtPrometheusSystem As Prometheus.VeltaLiaPrometheusSystemCatalogItem = qtPsc.FindPrometheusSystem(qtFile, strError)
                If qtPrometheusSystem Is Nothing Then
                    If strError = String.Empty Then strError = "Unable to start Prometheus: No matching Prometheus System found"
                    GoTo OpenFileExit
                End If

                ' Prepare and Open Prometheus Scenario Form
                SwForm.HourglassOn(VeltaLiaGlobals.Current.StudioForm)
                Dim frmPrometheusScenario As New Prometheus.VeltaLiaFormPrometheus
                frmPrometheusScenario.ResourcesPath = qtPrometheusSystem.FullPath
                frmPrometheusScenario.CommonDataXlsFile = Prometheus.VeltaLiaPrometheus.PrometheusCommonPath(True) & "System Data.xls"
                strError = frmPrometheusScenario.Initialize(qtPrometheusSystem.SystemID, qtEngineeringSystemNode, qtFile.FileFullPath)
                If strError <> String.Empty Then GoTo OpenFileExit
                strError = frmPrometheusScenario.LoadFile(False)
                If strError <> String.Empty Then GoTo OpenFileExit
                SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
                frmPrometheusScenario.Show()
            End If
        Else
            OpenFileDefault(qtFile, boolUseOpenWithDialog)
        End If

        Exit Sub
OpenFileExit:
        SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
        If strError <> String.Empty Then Application.VeltaLiaMessageBox.ShowError(strError)

    End Sub

    Protected Sub OpenFileDefault(ByVal qtFile As VeltaLiaFileNode, Optional ByVal boolUseOpenWithDialog As Boolean = False)
        Dim strError As String = String.Empty

        If boolUseOpenWithDialog Then
            Try
                ' OpenAs_RunDLL shows the Windows "Open with" dialog for the path.
                Process.Start("rundll32.exe", "shell32.dll, OpenAs_RunDLL " & qtFile.FileFullPath)
            Catch exError As Exception
                SwForm.HourglassOff(Me.ParentForm)
                Application.VeltaLiaMessageBox.ShowError("Unable to Open File: " & exError.Message)
            End Try
        Else
            Try
                SwForm.HourglassOn(Me.ParentForm)

                ' This is not really necessary, but all of the other
                ' methods to open files also do this, so the
                ' behavior stays consistent.
                If qtFile.EnsureLatestVersion(strError, False, Nothing, True) Then
                    LastProcessStarted = Process.Start(qtFile.FileFullPath)
                Else
                    Application.VeltaLiaMessageBox.ShowError("Unable to access file.")
                End If
                SwForm.HourglassOff(Me.ParentForm)
            Catch exError As Exception
                SwForm.HourglassOff(Me.ParentForm)
                Application.VeltaLiaMessageBox.ShowError("Unable to Open File: " & exError.Message)
            End Try
        End If

    End Sub

    Protected Sub OpenFileWpt(ByVal qtFile As VeltaLiaFileNode)

        Dim qtFileList As New VeltaLiaFileList
        qtFileList.Add(qtFile)

        ' Create form and show
        Dim frmOpen As New Tools.frmWorkPlaceTechOpen
        ' The form is shown before Initialize and closed again if Initialize fails.
        frmOpen.Show()

        'Initialize the form for file type. The Studio TabManager's CurrentTreeNode is used
        'in order to avoid a circular reference.
        If Not frmOpen.Initialize(VeltaLiaGlobals.Current.IStudioForm.TabManager.CurrentTreeNode, Tree.VeltaLiaTreeType.SystemTree, _
                             False, qtFileList) Then
            frmOpen.Close()
        End If

    End Sub

    Private Sub ShowProperties()
        ' Show the panel
        Me.spFileContainer.Panel2Collapsed = False
        Dim qtFile As VeltaLiaFileNode = Me.SelectedFileNode
        Me.lvFiles.BeginUpdate()
        If qtFile IsNot Nothing Then
            'automatically provide properties for the selected file
            qtFile.ActiveTab = "Properties"
            Me.TabManager.SetCurrentNode(qtFile, String.Empty, Nothing)
            Me.lvFiles.Focus()
        End If
        Me.lvFiles.EndUpdate()
    End Sub

    Private Sub ShowPreviousVersions()
        ' Show the panel
        Me.spFileContainer.Panel2Collapsed = False
        Dim qtFile As VeltaLiaFileNode = Me.SelectedFileNode
        Me.lvFiles.BeginUpdate()
        If qtFile IsNot Nothing Then
            'automatically provide properties for the selected file
            qtFile.ActiveTab = "Previous Versions"
            Me.TabManager.SetCurrentNode(qtFile, String.Empty, Nothing)
            Me.lvFiles.Focus()
        End If
        Me.lvFiles.EndUpdate()
    End Sub

    Protected Sub Rename()
        ' BeginEdit works only because the designer sets LabelEdit on lvFiles. The outcome is
        ' handled in lvFiles_AfterLabelEdit.
        If lvFiles.SelectedItems.Count > 0 Then
            lvFiles.SelectedItems(0).BeginEdit()
        End If
    End Sub

    Private Sub lvFiles_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvFiles.KeyDown

        If e.KeyCode = Keys.Delete Then
            ' PerformDelete reloads only when every delete succeeded. This call reloads even after
            ' an error or a cancelled prompt.
            PerformDelete()
            LoadFiles()
        ElseIf e.KeyCode = Keys.F2 Then
            Rename()
        ElseIf e.KeyCode = Keys.Enter Then
            If Me.SelectedFileNode Is Nothing Then
                Exit Sub
            End If
            OpenFile(Me.SelectedFileNode)
        End If

    End Sub

#End Region

#Region " Refresh List Button Functions"

    Private Sub RefreshFilesIndex()
        ' Disable the file watcher so that the notifications
        ' of the index files being written is disabled.  This
        ' will prevent notifications of newly created
        ' files (such as the index files being written) from
        ' requesting lvFiles to update
        If Me.FileWatcher IsNot Nothing Then Me.FileWatcher.EnableRaisingEvents = False

        'Create a list of nodes for which the index file data
        'will be updated.  
        Dim qtNodeList As New VeltaLiaGraphNodeList
        ' Descendants are included only when child items are shown. The current node is always
        ' added.
        If chkRecursive.Checked Then
            qtNodeList = Me.QtNode.GetDescendentChildren(False)
        End If
        qtNodeList.Add(Me.QtNode)

        'Read the directory to which the files were copied and update
        'the index files to reflect the files that are there.
        Dim strError As String = Global.Aldenor.Qt.Node.Projects.VeltaLiaProjectManager.UpdateNodeDataIndexes(Me.QtNode.ParentProject, qtNodeList, True, False)
        If strError <> String.Empty Then
            Application.VeltaLiaMessageBox.ShowError("Unable to refresh list: " & strError)
        End If

        ' ReEnable FileWatcher
        If Me.FileWatcher IsNot Nothing Then Me.FileWatcher.EnableRaisingEvents = True

        ' Load the file listview from the new list;
        LoadFiles()

    End Sub

    Private Sub DownloadAllFiles()

        'create a node list that contains this node and all of the
        'children nodes for which files will be downloaded
        Dim qtNodeList As New VeltaLiaGraphNodeList
        If chkRecursive.Checked Then
            qtNodeList = Me.QtNode.GetDescendentChildren(False)
        End If
        qtNodeList.Add(Me.QtNode)

        Dim strError As String = Global.Aldenor.Qt.Node.Projects.VeltaLiaProjectManager.DownloadDataForNodeList(Me.QtNode.ParentProject, qtNodeList, True)
        If strError <> String.Empty Then
            Application.VeltaLiaMessageBox.ShowError("Unable to refresh list: " & strError)
        End If

        ' Load the file listview from the new list;
        Me.LoadFiles()

    End Sub

#End Region

#Region " Load Lastest or Overwrite Utility Functions"

    Private Sub DownloadLatest()
        DownloadFiles(False)
        ' A reload happens here only when child items are shown.
        If chkRecursive.Checked Then LoadFiles()
    End Sub

    Private Sub IgnoreChanges()
        If Application.VeltaLiaMessageBox.ShowConfirmMessage("This will cause your changes to be lost and the most recent version of the file to be downloaded." & vbCrLf & vbCrLf & "Do you want to continue?", _
                                                          MessageBoxButtons.YesNo, _
                                                          MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
        DownloadFiles(True)
        LoadFiles()
    End Sub

    Private Sub DownloadFiles(ByVal boolOverwrite As Boolean)
        'This is somewhat depricated code in the sense that there is
        ' a file manager class in which a more efficient version of 
        ' copying multiple files minus the copy requires would be a
        ' good method to have in that class.

        Dim strError As String = String.Empty
        SwForm.HourglassOn(Me.ParentForm)

        'create a progress bar form
        Dim frmProgress As New VeltaLiaProgressForm
        frmProgress.Text = "Download Files"
        frmProgress.MainMessage = "Downloading files..."
        ' The main progress counts selected items, one step per file.
        frmProgress.MainProgressMaximum = Me.lvFiles.SelectedItems.Count
        frmProgress.Initialize(True)
        frmProgress.lblSubMessage.Text = ""
        ' Assign the SubProgresCallback routine to the file copy method delegate
        Dim pcbSetSubProgress As New Aldenor.IO.SwFile.FileSaveCallback(AddressOf frmProgress.SubProgresCallback)
        ' Reset progress bar;
        frmProgress.ResetMainProgress()
        ' Show the progress form;
        frmProgress.ShowOnTop()

        'initialize data transfer variables
        Dim lngTotalFileSize As Long = 0
        Dim datFileTransferBegin As DateTime = DateTime.Now

        'Copy the files to the local directory
        For Each itSelectedFile As ListViewItem In Me.lvFiles.SelectedItems
            Dim qtFile As VeltaLiaFileNode = CType(itSelectedFile.Tag, VeltaLiaFileNode)
            frmProgress.IncrementMainProgress()
            frmProgress.UpdateSubInformation(qtFile.Name.Value, CInt(qtFile.GetFileSize))
            qtFile.EnsureLatestVersion(strError, boolOverwrite, pcbSetSubProgress, True)
            ' An abort is checked after the current file finishes. The first error stops the loop
            ' and returns.
            If frmProgress.Abort Then Exit For
            If strError <> String.Empty Then
                frmProgress.Close()
                SwForm.HourglassOff(Me.ParentForm)
                Application.VeltaLiaMessageBox.ShowError(strError)
                Exit Sub
            Else
                ' Only sizes of files processed without error are summed for the transfer log.
                lngTotalFileSize += qtFile.GetFileSize()
            End If
        Next

        Dim datFileTransferComplete As DateTime = DateTime.Now
        If VeltaLiaGlobals.Current.LogFileTransfers Then
            'record file transfer, if file transfer logging is turned on
            Dim qtDataTransfer As Server.VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer
            qtDataTransfer.LogFileTransfer(VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "FileDownload", datFileTransferBegin, datFileTransferComplete, Me.lvFiles.SelectedItems.Count, lngTotalFileSize)
        End If
        frmProgress.Close()
        SwForm.HourglassOff(Me.ParentForm)

    End Sub

#End Region

#Region " Drag and Drop Related Code "
    ' ALL DRAG AND DROP RELATED CODE SHOULD BE EVENTUALLY MOVED TO A FILE MANAGER NOT TO A FILE NODE;

    Private Sub lvFiles_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvFiles.DragEnter
        ' Unknown data and Outlook messages are refused. A file list dragged from this same node
        ' is refused too, compared by the QTNID of the first file's owner. Everything else is
        ' accepted as a copy.
        e.Effect = DragDropEffects.None
        Select Case Application.VeltaLiaClipboard.GetDataObjectType(e.Data)
            Case Is = Application.VeltaLiaDataObjectType.Unknown, _
                     Application.VeltaLiaDataObjectType.OutlookMsg
                Exit Sub
            Case Is = Application.VeltaLiaDataObjectType.QtFileList
                'cannot drop files into yourself;
                Dim qtFileList As VeltaLiaFileList = CType(e.Data.GetData(GetType(VeltaLiaFileList).FullName), VeltaLiaFileList)
                If qtFileList.Count > 0 Then
                    If qtFileList.Item(0).FileManager.QtNode.QTNID.Value = Me.QtNode.QTNID.Value Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                End If
        End Select
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub lvFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvFiles.DragDrop
        If e.Effect <> DragDropEffects.None Then

            SwForm.HourglassOn(Me.ParentForm)

            'Disable listening for create/change events from the file watcher
            If Me.FileWatcher IsNot Nothing Then Me.FileWatcher.EnableRaisingEvents = False

            Dim strError As String = Me.QtNode.AddItemsFromClipboardDataObject(e.Data, Application.VeltaLiaClipboard.Action)

            'Enable lisetening for create/change events from the file watcher
            If Me.FileWatcher IsNot Nothing Then Me.FileWatcher.EnableRaisingEvents = True

            SwForm.HourglassOff(Me.ParentForm)
            If strError <> String.Empty Then
                Application.VeltaLiaMessageBox.ShowError("Error adding file: " & strError)
            End If
        End If
        ' Runs even when the drop was refused.
        LoadFiles()
    End Sub

    Private Sub lvFiles_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvFiles.ItemDrag
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim strError As String = String.Empty
        Dim datData As System.Windows.Forms.DataObject = Me.CreateFilledDataObject(strError)
        If datData Is Nothing Then Exit Sub
        ' The dragged data is also placed on the clipboard. With False it is not kept after the
        ' application exits.
        System.Windows.Forms.Clipboard.SetDataObject(datData, False)
        ' CreateFilledDataObject sets the action to Copy, so Cut must be set after it.
        Application.VeltaLiaClipboard.Action = Application.VeltaLiaClipboardAction.Cut
        Me.lvFiles.DoDragDrop(datData, DragDropEffects.All)
    End Sub

    Public Sub lvFiles_GiveFeedBack(ByVal sender As System.Object, _
                                    ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) _
                                    Handles lvFiles.GiveFeedback
        e.UseDefaultCursors = True
    End Sub

#End Region

#Region " Clipboard Related Methods"

    Public Function CanCopy() As Boolean Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.CanCopy
        ' could also check for files that can be copied;
        ' must return true or false for user command being handled
        Return Me.lvFiles.SelectedItems.Count > 0
    End Function

    Public Function CanCut() As Boolean Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.CanCut
        ' must return true or false for user command being handled
        Return Me.lvFiles.SelectedItems.Count > 0
    End Function

    Protected Function CanPaste() As Boolean
        ' must return true or false for user command being handled
        Dim actionType As Application.VeltaLiaDataObjectType = _
                Application.VeltaLiaClipboard.GetDataObjectType(System.Windows.Forms.Clipboard.GetDataObject())
        Return ((actionType = Application.VeltaLiaDataObjectType.FileDrop OrElse _
                actionType = Application.VeltaLiaDataObjectType.FileDropWithFolders) OrElse _
               actionType = Application.VeltaLiaDataObjectType.QtFileList)
    End Function
    Private Function CanPasteForMenuInterface() As Boolean Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.CanPaste
        Return Me.CanPaste
    End Function

    Public Function CanDelete() As Boolean Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.CanDelete
        ' must return true or false for user command being handled
        Return Me.lvFiles.SelectedItems.Count > 0
    End Function

    Public Function PerformCopy() As String Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.PerformCopy
        ' must return empty string on success or error string on failure
        ' to place the commanded data object on the clipboard, or error
        Dim strError As String
        ' During a label edit only the edited text is copied, not the files.
        If Me.mvarIsEditing Then
            'copy the text from the label
            Dim itEdit As ListViewItem = Me.lvFiles.SelectedItems.Item(0)
            System.Windows.Forms.Clipboard.Clear()
            System.Windows.Forms.Clipboard.SetText(itEdit.Text)
        Else
            SwForm.HourglassOn(Me.ParentForm)
            strError = String.Empty

            'Create the data object
            Dim objData As System.Windows.Forms.DataObject = CreateFilledDataObject(strError)
            ' On failure CreateFilledDataObject has already turned the hourglass off and shown the
            ' error.
            If objData Is Nothing Then
                Return strError
            End If
            System.Windows.Forms.Clipboard.SetDataObject(objData, False)

            SwForm.HourglassOff(Me.ParentForm)
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Every selected file is brought to its latest version before its path goes on the clipboard.
    ''' The first failure returns Nothing and nothing is placed on the clipboard.
    ''' </summary>
    Private Function CreateFilledDataObject(ByRef strError As String) As System.Windows.Forms.DataObject

        Dim qtListCopy As New VeltaLiaFileList
        Dim scFiles As New Specialized.StringCollection
        Dim datTransferBegin As DateTime = DateTime.Now
        Dim intFilesTransfered As Integer = 0
        Dim lngBytesTransfered As Long = 0

        For Each itemFile As ListViewItem In Me.lvFiles.SelectedItems
            Dim qtFile As VeltaLiaFileNode = DirectCast(itemFile.Tag, VeltaLiaFileNode)
            ' The status is read before EnsureLatestVersion runs. NeedsDownload and Shadowed files
            ' are the ones counted as downloaded for the transfer log.
            Select Case qtFile.GetFileSynchStatus.Value
                Case VeltaLiaFileSyncStatus.NeedsDownload, _
                     VeltaLiaFileSyncStatus.Shadowed
                    intFilesTransfered += 1
                    lngBytesTransfered += qtFile.GetFileSize
            End Select

            'make sure that it is the most recent version of the file that is
            'on the clipboard
            If qtFile.EnsureLatestVersion(strError, False, Nothing, False) Then
                qtListCopy.Add(qtFile)
                scFiles.Add(qtFile.FileFullPath)
            Else
                SwForm.HourglassOff(Me.ParentForm)
                Application.VeltaLiaMessageBox.ShowError("Unable to download file: " & strError)
                Return Nothing
            End If
        Next

        Dim datTransferEnd As DateTime = DateTime.Now
        If VeltaLiaGlobals.Current.LogFileTransfers Then
            'record file transfer, if file transfer logging is turned on
            Dim qtDataTransfer As Server.VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer
            qtDataTransfer.LogFileTransfer(VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "FileDownload", datTransferBegin, datTransferEnd, intFilesTransfered, lngBytesTransfered)
        End If

        Application.VeltaLiaClipboard.Action = Application.VeltaLiaClipboardAction.Copy
        Application.VeltaLiaClipboard.CurrentObject = qtListCopy

        Dim paramsClipboard As Application.VeltaLiaClipboardParameters = Application.VeltaLiaClipboardParameters.CreateParamsForObject(qtListCopy, Me.QtNode.ParentProject)
        Dim data As New System.Windows.Forms.DataObject
        ' The object carries a text marker, a file drop list for other programs, and the
        ' application's own clipboard format with the parameters.
        data.SetText("FileList")

        data.SetFileDropList(scFiles)
        data.SetData(Application.VeltaLiaClipboard.ClipboardFormat, paramsClipboard.ToString)
        Return data

    End Function
    Public Function PerformCut() As String Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.PerformCut
        ' must return empty string on success or error string on failure
        ' to place the commanded data object on the clipboard, or error
        Dim strError As String = PerformCopy()
        If strError <> String.Empty Then Return strError
        ' PerformCopy leaves the action at Copy, so Cut is set after it.
        Application.VeltaLiaClipboard.Action = Application.VeltaLiaClipboardAction.Cut
        Return String.Empty
    End Function

    Public Function PerformPaste() As String Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.PerformPaste
        ' must return empty string on success or error string on failure
        ' to perform the paste, or error
        SwForm.HourglassOn(Me.ParentForm)

        Dim strError As String = Me.QtNode.AddItemsFromClipboardDataObject(System.Windows.Forms.Clipboard.GetDataObject, Application.VeltaLiaClipboard.Action)

        SwForm.HourglassOff(Me.ParentForm)
        If strError <> String.Empty Then
            Return strError
        Else
            ' The list is reloaded only after a successful paste.
            LoadFiles()
            Return String.Empty
        End If
    End Function

    Public Function PerformDelete() As String Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.PerformDelete
        Dim strError As String = String.Empty
        Dim strPromptFiles As String = String.Empty
        ' With nothing selected, nothing is prompted and an empty string is returned.
        If lvFiles.SelectedItems.Count = 1 Then
            strPromptFiles = "this file?"
        ElseIf lvFiles.SelectedItems.Count > 1 Then
            strPromptFiles = "these files?"
        Else
            Return String.Empty
        End If

        Dim dlgButton As DialogResult = Application.VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete " & strPromptFiles, _
                                                                                      MessageBoxButtons.OKCancel, _
                                                                                      MessageBoxIcon.Question)
        If dlgButton = DialogResult.OK Then

            'Delete the files from the file manager if 
            'the files are known to that file manager.
            Dim scFileNames As New Specialized.StringCollection

            For Each itItem As ListViewItem In lvFiles.SelectedItems
                Dim qtFile As VeltaLiaFileNode = CType(itItem.Tag, VeltaLiaFileNode)
                Dim qtFileManager As VeltaLiaFileManager = qtFile.FileManager
                strError = qtFileManager.DeleteFile(qtFile, True)
                ' The first failing delete stops the loop. Files already deleted stay deleted and
                ' LoadFiles is skipped.
                If strError <> String.Empty Then GoTo PerformDeleteExit
            Next itItem

            Me.LoadFiles()
        End If

PerformDeleteExit:
        If strError <> String.Empty Then
            Application.VeltaLiaMessageBox.ShowError(strError)
        End If
        Return strError

    End Function

#End Region

#Region " Menu Context "

    ' The listview is already setup to handle the menu context like this;
    ' This should be changed soon, code of this type is far too redundant to be 
    ' repeated over and over again.
    Private Sub lvFiles_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFiles.Enter
        ' Edit commands from the main menus are routed to this tab while the list has focus or
        ' changes selection.
        Application.VeltaLiaMenuManager.MenuManager.CurrentMenuContext = Me
    End Sub

    Public Sub lvFiles_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFiles.Leave
        ' This should be changed soon, code of this type is far too redundant to be 
        ' repeated over and over again.
        Application.VeltaLiaMenuManager.MenuManager.ResetCurrentContext()
    End Sub

    Public Sub lvFiles_ItemSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) _
                                Handles lvFiles.ItemSelectionChanged
        Application.VeltaLiaMenuManager.MenuManager.CurrentMenuContext = Me
    End Sub

#End Region

#Region "Save/Load Column Widths to IniFile"

    ''' <summary>
    ''' Every width change writes all seven widths. A column removed from the list still has a width
    ''' to write.
    ''' </summary>
    Private Sub SaveColumnWidthsToIniFile()
        With VeltaLiaGlobals.Current.IniFile
            Dim strSection As String = "FilesTab"
            Dim strKey As String

            'File Name Column Width
            strKey = "FileNameColumnWidth"
            .WriteEntry(strSection, strKey, Me.colFileName.Width.ToString)

            'Synch Status Column Width
            strKey = "SynchStatusColumnWidth"
            .WriteEntry(strSection, strKey, Me.colSynchStatus.Width.ToString)

            'File Location Column Width
            strKey = "FileLocationColumnWidth"
            .WriteEntry(strSection, strKey, Me.colFileLocation.Width.ToString)

            'File Size Column Width
            strKey = "FileSizeColumnWidth"
            .WriteEntry(strSection, strKey, Me.colFileSize.Width.ToString)

            'Date Modified Column Width
            strKey = "DateModifiedColumnWidth"
            .WriteEntry(strSection, strKey, Me.colDateModified.Width.ToString)

            'File Type Column Width
            strKey = "FileTypeColumnWidth"
            .WriteEntry(strSection, strKey, Me.colFileType.Width.ToString)

            'Description Column Width
            strKey = "DescriptionColumnWidth"
            .WriteEntry(strSection, strKey, Me.colDescription.Width.ToString)

        End With
    End Sub

    Private Sub LoadColumnWidthsFromIniFile()
        With VeltaLiaGlobals.Current.IniFile
            Dim strSection As String = "FilesTab"
            Dim strKey As String

            'File Name Column Width
            strKey = "FileNameColumnWidth"
            ' Each width is at least 50. A stored 0 or 20 comes back as 50. A missing key keeps
            ' the width set by the designer.
            Me.colFileName.Width = Math.Max(50, .ReadInteger(strSection, strKey, Me.colFileName.Width))

            'Synch Status Column Width
            strKey = "SynchStatusColumnWidth"
            Me.colSynchStatus.Width = Math.Max(50, .ReadInteger(strSection, strKey, Me.colSynchStatus.Width))

            'File Location Column Width
            strKey = "FileLocationColumnWidth"
            Me.colFileLocation.Width = Math.Max(50, .ReadInteger(strSection, strKey, Me.colFileLocation.Width))

            'File Size Column Width
            strKey = "FileSizeColumnWidth"
            Me.colFileSize.Width = Math.Max(50, .ReadInteger(strSection, strKey, Me.colFileSize.Width))

            'Date Modified Column Width
            strKey = "DateModifiedColumnWidth"
            Me.colDateModified.Width = Math.Max(50, .ReadInteger(strSection, strKey, Me.colDateModified.Width))

            'File Type Column Width
            strKey = "FileTypeColumnWidth"
            Me.colFileType.Width = Math.Max(50, .ReadInteger(strSection, strKey, Me.colFileType.Width))

            'Description Column Width
            strKey = "DescriptionColumnWidth"
            Me.colDescription.Width = Math.Max(50, .ReadInteger(strSection, strKey, Me.colDescription.Width))

        End With
    End Sub

    ''' <summary>
    ''' Attached in the constructor after the initial load, not through Handles.
    ''' </summary>
    Private Sub lvFiles_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        Me.SaveColumnWidthsToIniFile()
    End Sub

#End Region

End Class
End Namespace
