' Builds the form's shared 16x16 image list, wires the tree views, toolbox, property tabs and edit
' menus together at startup, and runs the File menu and window-close paths that open, save and
' close projects. Initialize has to run first: it creates TabManager, which
' CreateProjectAndTreeManagers then hands to the two tree managers, and LoadTrees uses those
' managers without checking for Nothing. Project is the shared state that most branches test:
' whether it is Nothing, busy, local or held in the database, and how it is checked out. Closing
' goes through CloseProject, and its True result gates showing the project list, saving the form
' size and letting the form close.
Imports Aldenor.Data
Imports Aldenor.Drawing
Imports Aldenor.IO
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.UI.Toolbox
Imports Aldenor.Qt.UI.Tree

Partial Public Class frmStudio
    Inherits Form
    Implements IVeltaLiaStudioForm

    Friend WithEvents mnuDeveloperSteveCalendar As ToolStripMenuItem

    ''' <summary>
    ''' Created with the form; Initialize subscribes to its HistoryChanged event.
    ''' </summary>
    Public Property TreeHistoryManager As New VeltaLiaTreeHistoryManager Implements IVeltaLiaStudioForm.TreeHistoryManager

    Public ReadOnly Property CurrentProject As VeltaLiaProject Implements IVeltaLiaStudioForm.CurrentProject
        Get
            Return Project
        End Get
    End Property

    Public ReadOnly Property TabManager As VeltaLiaPropertyTabManager Implements IVeltaLiaStudioForm.TabManager
        Get
            Return mvarTabManager
        End Get
    End Property

    Public ReadOnly Property ProjectTreeView As VeltaLiaTreeView Implements IVeltaLiaStudioForm.ProjectTreeView
        Get
            Return tvProjectView
        End Get
    End Property

    Public ReadOnly Property NetworkTreeView As VeltaLiaTreeView Implements IVeltaLiaStudioForm.NetworkTreeView
        Get
            Return tvNetworkView
        End Get
    End Property

    Public ReadOnly Property ToolboxManager As VeltaLiaToolboxManager Implements IVeltaLiaStudioForm.ToolboxManager
        Get
            Return mvarToolboxManager
        End Get
    End Property

    ''' <summary>
    ''' Builds the list on first use if nothing has built it yet; Initialize calls LoadImages
    ''' unconditionally, so after startup every control shares the list made there.
    ''' </summary>
    Public ReadOnly Property Images As ImageList Implements IVeltaLiaStudioForm.Images
        Get
            If tnilImages Is Nothing Then
                LoadImages()
            End If
            Return tnilImages
        End Get
    End Property

    ''' <summary>
    ''' Embedded images go in first, through a direct Add, and folder images go in through
    ''' AddImageToList, which skips keys that already exist, so an embedded image keeps its key
    ''' against a folder file of the same name.
    ''' </summary>
    Private Sub LoadImages()
        tnilImages = New ImageList

        ' ImageList draws every image at ImageSize, so larger icons are scaled down to 16x16;
        ' LoadImagesFromFolder pads only the images that are too small.
        tnilImages.ColorDepth = ColorDepth.Depth16Bit
        tnilImages.ImageSize = New Size(16, 16)
        tnilImages.TransparentColor = Color.Transparent

        LoadImagesFromEmbeddedResources()


        ' The folder path is joined by plain string concatenation, so it relies on IconsPath(True)
        ' ending with a path separator.
        LoadImagesFromFolder(VeltaLiaGlobals.Current.IconsPath(True) + "Tree Icons")
    End Sub

    Private Sub LoadImagesFromEmbeddedResources()

        Dim ManifestNames As String() = New String() {
            "Aldenor.Applications.Studio.FormIcons.resources"
        }

        For Each strManifestName As String In ManifestNames

            ' GetManifestResourceStream returns Nothing when the name is not in the assembly, and
            ' the ResourceReader constructor then throws, so every name in the array must match an
            ' embedded resource.
            Using rr As New System.Resources.ResourceReader(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(strManifestName))

            Dim dict As IDictionaryEnumerator = rr.GetEnumerator()
            While dict.MoveNext()
                Dim strImageName As String = dict.Key.ToString
                Dim imgSource As Object = dict.Value

                ' Only Bitmap entries are kept, under their resource key as is, with none of the
                ' _Normal/_Selected pairing that folder files receive.
                If TypeOf imgSource Is Bitmap Then
                    tnilImages.Images.Add(dict.Key.ToString, CType(imgSource, Image))
                End If
            End While
            End Using
        Next
    End Sub

    Private Sub LoadImagesFromFolder(strImagePath As String)
        Dim ErrorMessage As String = String.Empty

        ' An empty or missing folder yields no files, and the method returns without adding
        ' anything.
        Dim strFiles As List(Of String) = SwDirectory.DirectoryGetFilesAsList(strImagePath, "", "")
        If strFiles.Count = 0 Then
            Exit Sub
        End If
        For Each strFilePath As String In strFiles
            ' Files that fail validation or loading are skipped silently; ErrorMessage is filled
            ' by the loader but never read.
            If SwImage.IsValidImageFile(strFilePath) = False Then Continue For
            Dim img As Image = SwImage.LoadFromFile(strFilePath, ErrorMessage)
            If img Is Nothing Then Continue For

            ' Only images under 16 pixels in either dimension are copied onto a new 16x16 bitmap,
            ' which starts fully transparent, so the unused border shows through.
            If img.Width < 16 OrElse img.Height < 16 Then
                Dim bmp As New Bitmap(img)
                Dim bmp16x16 As New Bitmap(16, 16)

                ' Centring offsets: a 9x12 image gives x = Ceiling(3.5) = 4 and y = Floor(2) = 2,
                ' so an odd leftover pixel goes to the left margin horizontally but to the bottom
                ' margin vertically. For a 20x8 image, Max(0, …) keeps x at 0 and the loop stops
                ' at column 15.
                Dim x As Integer = Math.Max(0, Math.Ceiling((16 - bmp.Width) / 2))
                Dim y As Integer = Math.Max(0, Math.Floor((16 - bmp.Height) / 2))

                For h As Integer = 0 To Math.Min(bmp.Width, 16) - 1
                    For v As Integer = 0 To Math.Min(bmp.Height, 16) - 1
                        bmp16x16.SetPixel(h + x, v + y, bmp.GetPixel(h, v))
                    Next
                Next

                ' The source image is disposed once its pixels are copied, and the padded bitmap
                ' takes its place for the key logic below.
                bmp.Dispose()
                img.Dispose()
                img = bmp16x16
            End If



            ' The key is the file name without its extension. For example, Folder.png is stored
            ' twice, as Folder_Normal and Folder_Selected, sharing one Image, while
            ' Folder_selected.png is stored under its own name. ImageList keys ignore case, so
            ' whichever of these arrives first keeps the key.
            Dim strName As String = SwFile.FileSpecFilePrefix(strFilePath)
            If strName.ToLower.EndsWith("_selected") OrElse strName.ToLower.EndsWith("_normal") Then
                AddImageToList(strName, img)
            Else
                AddImageToList(strName + "_Normal", img)
                AddImageToList(strName + "_Selected", img)
            End If
        Next
    End Sub

    ''' <summary>
    ''' First one wins: a duplicate key is ignored rather than replacing the stored image.
    ''' </summary>
    Private Sub AddImageToList(strKey As String, img As Image)
        If Not tnilImages.Images.ContainsKey(strKey) Then
            tnilImages.Images.Add(strKey, img)
        End If
    End Sub

    ''' <summary>
    ''' Registering the form globally comes first so that anything called below that reaches
    ''' StudioForm finds this instance.
    ''' </summary>
    Public Sub Initialize()

        Global.Aldenor.Qt.VeltaLiaGlobals.Current.StudioForm = Me

        SetTitleBarText()
        Global.Aldenor.Qt.VeltaLiaGlobals.Current.SetShowTreeToolTips()

        lblStatusBackground.Text = String.Empty
        UpdateNetworkStatusMessage()

        lblMemory.Visible = True

        ' Memory display settings are read from the INI once at startup; the timer interval
        ' defaults to 1000 when the key is absent.
        StatusBarShowPeaks = Global.Aldenor.Qt.VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "ShowMemoryOnStatusPeaks", False)
        StatusBarTimer = New Timer
        AddHandler StatusBarTimer.Tick, AddressOf StatusBarTimer_Tick
        StatusBarTimer.Interval = Global.Aldenor.Qt.VeltaLiaGlobals.Current.IniFile.ReadInteger("Settings", "ShowMemoryOnStatusBarInterval", 1000)
        StatusBarTimer.Start()

        ' The list is rebuilt here even if the Images getter already built one, and the single
        ' ImageList instance is then assigned to every tree, panel and the tab control below.
        LoadImages()


        tvToolbox.ImageList = Images
        tvProjectView.ImageList = Images
        tvNetworkView.ImageList = Images
        pnlToolbox.ImageList = Images
        pnlProjectView.ImageList = Images
        pnlNetworkView.ImageList = Images
        pnlPropertyTabs.ImageList = Images
        'The toolbox needs to know how to make nodes for the drag and drop type things
        mvarToolboxManager = New VeltaLiaToolboxManager(tvToolbox, My.Resources.FormIcons.Plus, My.Resources.FormIcons.Minus)
        mnuDeveloper.Visible = VeltaLiaGlobals.Current.DeveloperMode
        mnuSpecialCase.Visible = False

        ' TabManager must exist before the toolbox manager is linked to it at the next step and
        ' before CreateProjectAndTreeManagers passes it on.
        mvarTabManager = New VeltaLiaPropertyTabManager
        TabManager.DeveloperMode = VeltaLiaGlobals.Current.DeveloperMode
        TabManager.SetTabControl(tcTopTabControl)
        tcTopTabControl.ImageList = Images
        TabManager.ParentContainer = pnlPropertyTabs

        mvarToolboxManager.PropertyTabManager = TabManager


        ' The shared menu manager gets each toolbar button paired with its Edit menu item, so both
        ' can be handled together.
        With VeltaLiaMenuManager.MenuManager
            .CopyButton = tsbCopy
            .CopyMenuItem = mnuEditCopy
            .CutButton = tsbCut
            .CutMenuItem = mnuEditCut
            .PasteButton = tsbPaste
            .PasteMenuItem = mnuEditPaste
            .DeleteButton = tsbDelete
            .DeleteMenuItem = mnuEditDelete
            .SelectAllMenuItem = SelectAllToolStripMenuItem
        End With
        DisableMenuItems()

        ' Each view option is copied from the INI into the globals and mirrored on its menu check
        ' mark; the defaults are True, False and False.
        VeltaLiaGlobals.Current.ViewFileSyncStatus = Global.Aldenor.Qt.VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "ViewFileSyncStatus", True)
        mnuViewFileSynchStatus.Checked = VeltaLiaGlobals.Current.ViewFileSyncStatus

        VeltaLiaGlobals.Current.ViewFileVersionNumber = Global.Aldenor.Qt.VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "ViewFileVersionNumber", False)
        mnuViewFileVersionNumber.Checked = VeltaLiaGlobals.Current.ViewFileVersionNumber

        VeltaLiaGlobals.Current.ViewFileDocumentState = Global.Aldenor.Qt.VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "ViewFileDocumentState", False)
        mnuViewFileDocumentState.Checked = VeltaLiaGlobals.Current.ViewFileDocumentState

        mnuDeveloperToggleShowSystemPropertiesTab.Checked = VeltaLiaGlobals.Current.ShowSystemPropertiesTab


        ' One connection is passed for both arguments of VeltaLiaTzConnections.
        Dim tmpConnection As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim CurrentTzConnections As New VeltaLiaTzConnections(tmpConnection, tmpConnection)
        CreateTzMenus(CurrentTzConnections, VeltaLiaGlobals.Current.GetLocalClaptonAccount(False))


        ' The Project Builder help entry is shown only when the module is present, and enabled
        ' only when its help file exists on disk.
        Dim boolHasModule As Boolean
        boolHasModule = VeltaLiaGlobals.Current.HasModuleProjectBuilder
        mnuHelpProjectBuilder.Visible = boolHasModule
        mnuHelpSeparatorProjectBuilder.Visible = boolHasModule
        mnuHelpProjectBuilder.Enabled = SwFile.FileExists(VeltaLiaGlobals.Current.ProjectBuilderPath(True) + "TACPB.chm")

        boolToolboxHidden = True
        boolNetworkHidden = True
        boolProjectHidden = False
        TogglePanels()

        ' After subscribing, the handler is called once with Nothing arguments so the estimating
        ' toolbar starts in its no-node state.
        AddHandler TabManager.CurrentNodeChanged, AddressOf EnableDisableEstimatingToolbar
        EnableDisableEstimatingToolbar(Nothing, Nothing)

        AddHandler TreeHistoryManager.HistoryChanged, AddressOf TreeHistoryManager_HistoryChanged


        ' Every docked panel, splitter and the view toolbar are hidden here, after TogglePanels,
        ' so the form starts with none of them visible even though the project panel flag was set
        ' to shown.
        tsView.Visible = False
        pnlPropertyTabs.Visible = False
        Splitter3.Visible = False
        pnlNetworkView.Visible = False
        Splitter2.Visible = False
        pnlProjectView.Visible = False
        Splitter1.Visible = False
        pnlToolbox.Visible = False

        'Show the newsfeed window
        If VeltaLiaGlobals.Current.IsStudio360 Then
            mnuHelpAbout.Text = "&About Studio360..."
            mnuHelpAbout.Image = Nothing
        End If
        ShowNewsFeedWindow()
    End Sub

    ''' <summary>
    ''' Admin is visible if the user holds any of three roles, if the INI enables the parts database
    ''' manager, or if any app is licensed for a Tz component.
    ''' </summary>
    Private Sub DisableMenuItems()
        mnuViewRecycledItems.Enabled = False
        tsbRecycledItems.Enabled = False

        mnuAdmin.Visible = (VeltaLiaGlobals.Current.CurrentUser.IsITAdmin.Value OrElse
            VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value OrElse
            VeltaLiaGlobals.Current.CurrentUser.PartsDbAdmin.Value OrElse
            VeltaLiaGlobals.Current.IniFile.ReadBoolean("Parts Database Manager", "Enabled", False) OrElse
            VeltaLiaTz.LicenseHasComponentForAnyApp(Nothing))


        ' The same license check sets the management module item and shows or hides every menu
        ' currently in TzMenus.
        Dim boolHasTzLicense = VeltaLiaTz.LicenseHasComponentForAnyApp(Nothing)
        mnuAdminManagementModule.Visible = boolHasTzLicense

        For Each tmp In TzMenus
            tmp.Visible = boolHasTzLicense
        Next


    End Sub

    ''' <summary>
    ''' Creates only the pieces that are missing, so repeated calls keep the existing project and
    ''' managers. Both managers receive TabManager, which is Nothing until Initialize has run.
    ''' </summary>
    Public Sub CreateProjectAndTreeManagers()
        'Make sure we have a project
        If Project Is Nothing Then
            Project = New VeltaLiaProject
        End If

        If mvarProjectViewManager Is Nothing Then
            'Knowing the project view tree view, we can create the project view manager
            mvarProjectViewManager = New VeltaLiaProjectTreeViewManager(tvProjectView)
            mvarProjectViewManager.PropertyTabManager = TabManager
        End If


        If mvarNetworkViewManager Is Nothing Then
            'Knowing the network view tree view, we can create the network view manager
            mvarNetworkViewManager = New VeltaLiaNetworkTreeViewManager(tvNetworkView)
            mvarNetworkViewManager.PropertyTabManager = TabManager
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without a project. Otherwise both trees load from the same graph, the project
    ''' tree from RootProject and the network tree from RootNetwork.
    ''' </summary>
    Public Sub LoadTrees()
        'Knowing the project view manager and the project graph, we can create tree of nodes
        If Project IsNot Nothing Then
            Dim PGraph As VeltaLiaProjectGraph = Project.ProjectGraph
            mvarProjectViewManager.LoadFromGraph(PGraph, PGraph.RootProject)
            mvarNetworkViewManager.LoadFromGraph(PGraph, PGraph.RootNetwork)
        End If
    End Sub

    ''' <summary>
    ''' End terminates the process at once, so FormClosing and FormClosed below never run and the
    ''' form size is not saved.
    ''' </summary>
    Public Sub ShutdownWithEnd()
        End
    End Sub

    ''' <summary>
    ''' Reuses the Close Project menu handler, so a successful close may also show the project list,
    ''' and it does show the news feed and refresh the title.
    ''' </summary>
    Public Sub TryToCloseProject()
        mnuFileCloseProject_Click(Nothing, Nothing)
    End Sub

    Private Sub frmStudio_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ResizeNewsFeedWindow()
    End Sub

    ''' <summary>
    ''' With no project, the form size is saved and any failure ignored; a busy project blocks the
    ''' close. A close the user did not start closes the project without a prompt and cancels the
    ''' close if that fails. A user close asks Cancel, NotSave or Save.
    ''' </summary>
    Private Sub frmStudio_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim frmCloseWindow As VeltaLiaFormConfirmClose

        If Project Is Nothing Then
            Try
                SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile, "")
            Catch ex As Exception
            End Try

        ElseIf Project.ProjectIsBusy = True Then
            e.Cancel = True
        Else
            If e.CloseReason <> CloseReason.UserClosing Then
                If CloseProject(False) = True Then
                    SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile, "")
                Else
                    e.Cancel = True
                End If
            Else

            frmCloseWindow = New VeltaLiaFormConfirmClose()
            frmCloseWindow.ShowDialog()

            Select Case frmCloseWindow.CloseDialogResult
                Case VeltaLiaFormConfirmClose.CloseDialogResults.Cancel
                    e.Cancel = True
                Case VeltaLiaFormConfirmClose.CloseDialogResults.NotSave
                    CloseProject(True)
                    SetTitleBarText()
                    'The user does not want to close the application, 
                    'so we must cancel the close. This has to be done
                    'here to avoid the warning message that comes up
                    'when you call End from a subsequent call (like 
                    'from the beginning of CloseProject).
                    e.Cancel = True
                Case VeltaLiaFormConfirmClose.CloseDialogResults.Save
                    If CloseProject(True) = True Then
                        SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile, "")
                    Else
                        e.Cancel = True
                    End If
            End Select
            End If
        End If

        ' The title is refreshed on every path, including cancelled ones.
        SetTitleBarText()
    End Sub

    ''' <summary>
    ''' Clearing the global reference stops other code from reaching this closed form; errors from
    ''' Application.Exit are ignored.
    ''' </summary>
    Private Sub frmStudio_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Global.Aldenor.Qt.VeltaLiaGlobals.Current.StudioForm = Nothing

        VeltaLiaFormPzPartsBrowser.DisposeOfSharedForm()

        Try
            System.Windows.Forms.Application.Exit()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' States are recomputed every time the File menu opens. Save needs a project that is not
    ''' flagged against saving and that is either not in the database or checked out by this user;
    ''' for example, a database project that is CheckedInLatest has Save disabled and, when
    ''' WorkConnected, Check Out enabled.
    ''' </summary>
    Private Sub mnuFile_DropDownOpening(sender As System.Object, e As System.EventArgs) Handles mnuFile.DropDownOpening
        mnuFileNewProject.Enabled = Not VeltaLiaGlobals.Current.InvalidLicense
        mnuFileOpenProject.Enabled = Not VeltaLiaGlobals.Current.InvalidLicense
        tsbOpenProject.Enabled = Not VeltaLiaGlobals.Current.InvalidLicense
        mnuFileCloseProject.Enabled = (Not Project Is Nothing)
        mnuFileSaveProject.Enabled = (Not Project Is Nothing) AndAlso
            Not Project.DontAllowSspSaveOrCheckIn AndAlso
                (Not (Project.ProjectLocale = VeltaLiaProjectLocale.Database) OrElse
                Project.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutBySelf)
        mnuFileAddProjectServer.Visible = (Not Project Is Nothing) AndAlso Project.ProjectLocale = VeltaLiaProjectLocale.Local AndAlso VeltaLiaGlobals.Current.NetworkAvailable(False)
        mnuFileDownloadAllFiles.Visible = (Not Project Is Nothing) AndAlso (Not Project.ProjectLocale = VeltaLiaProjectLocale.Local)
        mnuFileDownloadAllFiles.Enabled = (Not Project Is Nothing) AndAlso Project.WorkConnected
        mnuFileRefreshIndexes.Visible = (Not Project Is Nothing) AndAlso Not Project.ProjectLocale = VeltaLiaProjectLocale.Local
        mnuFileRefreshIndexes.Enabled = (Not Project Is Nothing) AndAlso Project.WorkConnected
        mnuFileUploadAllFiles.Visible = (Not Project Is Nothing) AndAlso (Not Project.ProjectLocale = VeltaLiaProjectLocale.Local)
        mnuFileUploadAllFiles.Enabled = (Not Project Is Nothing) AndAlso Project.WorkConnected
        mnuFileServerSynchSeperator.Visible = (Not Project Is Nothing) AndAlso (Not Project.ProjectLocale = VeltaLiaProjectLocale.Local OrElse VeltaLiaGlobals.Current.NetworkAvailable(False))
        mnuFileCheckOut.Visible = (Not Project Is Nothing) AndAlso Not Project.ProjectLocale = VeltaLiaProjectLocale.Local
        mnuFileCheckOut.Enabled = (Not Project Is Nothing) AndAlso Project.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedInLatest AndAlso Project.WorkConnected
        mnuFileCheckIn.Visible = (Not Project Is Nothing) AndAlso Not Project.ProjectLocale = VeltaLiaProjectLocale.Local
        mnuFileCheckIn.Enabled = (Not Project Is Nothing) AndAlso Project.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutBySelf AndAlso Project.WorkConnected
        mnuFileCheckoutSeperator.Visible = (Not Project Is Nothing) AndAlso Not Project.ProjectLocale = VeltaLiaProjectLocale.Local

        CreateRecentProjectMenuItems()
        CreateFavoriteProjectMenuItems()
        ' Remote login appears only when AccountFamilyNumber is nonzero.
        mnuFileRemoteLogin.Visible = (VeltaLiaGlobals.Current.AccountFamilyNumber <> 0)
        mnuFileRemoteLoginSeparator.Visible = (VeltaLiaGlobals.Current.AccountFamilyNumber <> 0)
    End Sub

    ''' <summary>
    ''' The new-project list appears only if the current project closed; errors from it are
    ''' swallowed, and the hourglass is always cleared.
    ''' </summary>
    Private Sub mnuFileNewProject_Click(sender As Object, e As EventArgs) Handles mnuFileNewProject.Click
        SwForm.HourglassOn(Me)
        If CloseProject(False) = True Then
            Try
                frmMain.ShowNewProjectList()
            Catch ex As Exception
            End Try
        End If
        SwForm.HourglassOff(Me, False)
    End Sub

    Private Sub tsbOpenProject_Click(sender As Object, e As EventArgs) Handles tsbOpenProject.Click
        DisplayProjectList(False)
    End Sub

    Private Sub mnuFileOpenProject_Click(sender As Object, e As EventArgs) Handles mnuFileOpenProject.Click
        DisplayProjectList(False)
    End Sub

    Private Sub mnuFileCloseProject_Click(sender As Object, e As EventArgs) Handles mnuFileCloseProject.Click
        If CloseProject(False) Then
            If VeltaLiaGlobals.Current.ShowOpenProjectList Then
                DisplayProjectList(False)
            End If
            ShowNewsFeedWindow()
            SetTitleBarText()
        End If
    End Sub

    ''' <summary>
    ''' The flag blocks reentry, so a second Open request while the list is showing does nothing.
    ''' </summary>
    Private Sub DisplayProjectList(boolForceShowLocalProjects As Boolean)
        If ProjectListIsDisplayed Then
            Exit Sub
        End If
        ProjectListIsDisplayed = True
        SwForm.HourglassOn(Me)
        If CloseProject(False) Then
            Try
                frmMain.ShowOpenProjectList(boolForceShowLocalProjects)
            Catch ex As Exception
            End Try
        End If
        SwForm.HourglassOff(Me, False)
        ProjectListIsDisplayed = False
    End Sub

    ''' <summary>
    ''' Saves only to the local folder, with a wait cursor for the duration.
    ''' </summary>
    Private Sub mnuFileSave_Click(sender As Object, e As EventArgs) Handles mnuFileSaveProject.Click
        If Not Project Is Nothing Then
            Cursor.Current = Cursors.WaitCursor
            Project.SaveProjectToLocalFolder(Nothing)
            Cursor.Current = Cursors.Arrow
        End If
    End Sub

    ''' <summary>
    ''' Any ProjectClosing handler can cancel, and it does so before anything is cleared. The method
    ''' does not unload the trees or set Project to Nothing; it clears the tabs, stores which nodes
    ''' are expanded in each tree in the project's INI under Studio Form, and raises ProjectClosed.
    ''' </summary>
    Private Function CloseProjectForReload() As Boolean
        Dim feaClosing As New FormClosingEventArgs(CloseReason.FormOwnerClosing, False)
        RaiseEvent ProjectClosing(Me, feaClosing)
        If feaClosing.Cancel() Then
            Return False
        End If

        TabManager.Clear()

        If Not Project Is Nothing Then
            ' Both tree managers are used here without a check, so CreateProjectAndTreeManagers
            ' must have run whenever a project is open.
            Dim strTree As String = GetExpandedTreeNodeIds(mvarProjectViewManager.ManagedTree)
            Project.WriteIniEntry("Studio Form", "ProjectTree", strTree)
            Dim strNetworkTree As String = GetExpandedTreeNodeIds(mvarNetworkViewManager.ManagedTree)
            Project.WriteIniEntry("Studio Form", "NetworkTree", strNetworkTree)
        End If

        Dim feaClosed As New FormClosedEventArgs(CloseReason.FormOwnerClosing)
        RaiseEvent ProjectClosed(Me, feaClosed)

        Return True
    End Function

End Class
