' Drives a node properties panel whose tab pages come from the node being shown. The manager binds
' to one TabControl through SetTabControl and needs ParentContainer for the title. SetCurrentNode
' lets the selected page save or veto, then asks the new node for its pages, adds them and selects
' the remembered tab. Each page object owns a TabPage whose Tag points back to it, so Selecting
' and Deselecting reach ShowPage and SwitchActivePage. A page is built once on its first show and
' reloaded from the node on every show. Dirty pages save through ValidatePage and SavePageToNode
' after an optional prompt, and Cancel or a failure keeps the current page.
Imports System.Resources
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.Application

Namespace UI.PropertyTabs

#Region "User Control"

    ''' <summary>
    ''' Base control offering the same load, dirty, validate and save hooks as the tab page class.
    ''' Here ValidatePage and ConfirmSave default to False rather than True, so a subclass must
    ''' override them before a save path accepts it.
    ''' </summary>
    Public Class VeltaLiaPropertyPageUserControl
        Inherits UserControl

        Private WithEvents mvarQtNode As VeltaLiaNode
        Public Property QtNode() As VeltaLiaNode
            Set(ByVal value As VeltaLiaNode)
                ' ClearControl runs only when a node is already held and the new value differs
                ' from it by Equals. The first assignment and a re-assignment of the same node
                ' leave the control as it is.
                If Not (mvarQtNode Is Nothing OrElse mvarQtNode.Equals(value)) Then
                    ClearControl()
                End If
                mvarQtNode = value
            End Set
            Get
                Return mvarQtNode
            End Get
        End Property

        Public Overridable Function LoadPageFromNode() As String
            Return ""
        End Function

        Public Overridable Function IsPageDirty() As Boolean
            Return False
        End Function

        Public Overridable Function ValidatePage() As Boolean
            Return False
        End Function

        Public Overridable Function ConfirmSave() As Boolean
            Return False
        End Function

        Public Overridable Function SavePageToNode() As String
            Return ""
        End Function

        Protected Overridable Sub ClearControl()
        End Sub

        Public Overridable Sub HideControl()
        End Sub

    End Class

#End Region

#Region " Tab Control"


    ''' <summary>
    ''' Holds the currently shown node and its tree node, and routes the bound TabControl's
    ''' selection events to the page objects kept in each TabPage.Tag.
    ''' </summary>
    Public Class VeltaLiaPropertyTabManager

#Region " Member Variables "
        Private mvarCurrentTabControl As TabControl
        Private mvarCurrentNode As VeltaLiaNode
        ''' <summary>
        ''' Created once per manager and exposed read-only through TabPageCache.
        ''' </summary>
        Private mvarTabPageCache As VeltaLiaPropertyTabPageDictionary
        Private mvarDeveloperMode As Boolean = False
        Private mvarPanel As VeltaLiaPanel
        Private mvarCurrentTreeNode As VeltaLiaTreeNode
        ''' <summary>
        ''' Set by FlagToRefreshIfCurrentNode and cleared at the start of every SetCurrentNode call.
        ''' </summary>
        Private mvarRefreshCurrentNode As Boolean

#End Region

#Region " Constructor "
        Public Sub New()
            mvarTabPageCache = New VeltaLiaPropertyTabPageDictionary()
        End Sub
#End Region

#Region " Properites "
        Public Property DeveloperMode() As Boolean
            Get
                Return Me.mvarDeveloperMode
            End Get
            Set(ByVal Value As Boolean)
                Me.mvarDeveloperMode = Value
            End Set
        End Property

        Public Property ParentContainer() As VeltaLiaPanel
            Get
                Return Me.mvarPanel
            End Get
            Set(ByVal Value As VeltaLiaPanel)
                Me.mvarPanel = Value
            End Set
        End Property

        Public Property CurrentNode() As VeltaLiaNode
            Get
                Return Me.mvarCurrentNode
            End Get
            Set(ByVal Value As VeltaLiaNode)
                Me.mvarCurrentNode = Value
            End Set
        End Property

        Public Property CurrentTreeNode() As VeltaLiaTreeNode
            Get
                Return Me.mvarCurrentTreeNode
            End Get
            Set(ByVal Value As VeltaLiaTreeNode)
                Me.mvarCurrentTreeNode = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the bound TabControl, so SetTabControl must run first. With no tab selected (index
        ''' -1) the result is an empty string.
        ''' </summary>
        Public ReadOnly Property ActiveTabName() As String
            Get
                If Me.mvarCurrentTabControl.SelectedIndex >= 0 Then
                    Return Me.mvarCurrentTabControl.TabPages(Me.mvarCurrentTabControl.SelectedIndex).Name
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The match is by reference (Is), not by Equals, so an equal but distinct node object
        ''' leaves the flag unchanged.
        ''' </summary>
        Public Sub FlagToRefreshIfCurrentNode(ByVal qtNode As VeltaLiaNode)
            If qtNode Is Me.CurrentNode Then
                Me.FlagToRefreshCurrentNode = True
            End If
        End Sub
        Public Property FlagToRefreshCurrentNode() As Boolean
            Get
                Return Me.mvarRefreshCurrentNode
            End Get
            Set(ByVal Value As Boolean)
                Me.mvarRefreshCurrentNode = Value
            End Set
        End Property

        Public ReadOnly Property TabPageCache() As VeltaLiaPropertyTabPageDictionary
            Get
                Return mvarTabPageCache
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Each call adds handlers and none are removed. A second call on the same control would
        ''' make every selection run ShowPage twice.
        ''' </summary>
        Public Sub SetTabControl(ByVal varTabControl As TabControl)
            Me.mvarCurrentTabControl = varTabControl
            AddHandler mvarCurrentTabControl.Selecting, AddressOf TabControls_SelectingItem
            AddHandler mvarCurrentTabControl.Deselecting, AddressOf TabControls_DeselectingItem
        End Sub

        ''' <summary>
        ''' Needs both ParentContainer and the tab control. The pages are removed without HidePage
        ''' and without any save prompt.
        ''' </summary>
        Public Sub Clear()
            Me.ParentContainer.Title = "Properties"
            Me.mvarCurrentTabControl.TabPages.Clear()
        End Sub

        Public Function GetCurrentNode() As VeltaLiaNode
            Return Me.CurrentNode
        End Function

        Public Function GetCurrentGraphNode() As Global.Aldenor.Qt.Node.Graph.VeltaLiaGraphNode
            ' Returns Nothing for no node. Throws InvalidCastException when the current node is
            ' not a VeltaLiaGraphNode.
            Return CType(Me.CurrentNode, Global.Aldenor.Qt.Node.Graph.VeltaLiaGraphNode)
        End Function

        ''' <summary>
        ''' Saves through ValidateAndSaveActivePage, so the message box offers Cancel only when
        ''' boolAllowCancel is True. It calls no HidePage, and it leaves CurrentNode and its
        ''' handlers in place; only the pages and title are reset.
        ''' </summary>
        Public Function ClearCurrentNode(ByVal boolAllowCancel As Boolean, ByRef strError As String) As Boolean
            Dim tp As TabPage
            Dim tpp As VeltaLiaPropertyTabPage

            If Not mvarCurrentTabControl Is Nothing Then
                ' Validate the page before switching to a different one.
                If Not CurrentNode Is Nothing Then
                    tp = mvarCurrentTabControl.SelectedTab
                    If Not tp Is Nothing Then
                        tpp = CType(tp.Tag, VeltaLiaPropertyTabPage)
                        If ValidateAndSaveActivePage(tpp, boolAllowCancel, strError) = False Then
                            ' save failed
                            Return (False)
                        End If
                    End If
                End If
            End If
            Clear()
            Return True
        End Function

        ''' <summary>
        ''' Returns False, with the old node still shown, when no tab control is bound or the
        ''' current page vetoes the switch. Otherwise it rebuilds every tab for qtnCurrent and
        ''' raises CurrentNodeChanged.
        ''' </summary>
        Public Function SetCurrentNode(ByVal qtnCurrent As VeltaLiaNode, Optional ByRef strError As String = "", Optional ByVal tnCurrent As VeltaLiaTreeNode = Nothing) As Boolean
            Dim tabPropertyTabList As VeltaLiaPropertyTabPageList
            Dim strTabName As String
            Dim tabPropertyTab As VeltaLiaPropertyTabPage

            ' ======================================
            ' Populate the property tab for the unit
            ' ======================================
            Me.FlagToRefreshCurrentNode = False

            If Me.mvarCurrentTabControl Is Nothing Then
                strError = "Unable to load property tabs.  No tab controls are present."
                Return (False)
            End If


            ' Validate the page before switching to a different one.
            If Not mvarCurrentNode Is Nothing Then

                ' allow saving of any changes on the page (if required)
                Dim tab As TabPage = Me.mvarCurrentTabControl.SelectedTab
                If Not tab Is Nothing Then
                    Dim tabProperty As VeltaLiaPropertyTabPage = CType(tab.Tag, VeltaLiaPropertyTabPage)
                    ' SwitchActivePage may prompt and save. On Cancel, a failed validation or a
                    ' save error, nothing below has run yet, so the old node and its pages stay
                    ' intact.
                    If Not SwitchActivePage(tabProperty) Then
                        Return (False)
                    End If
                    With Me.mvarCurrentNode.Name
                        RemoveHandler .ValueChanged, AddressOf Name_ValuedChanged
                    End With
                End If
                RemoveHandler Me.mvarCurrentNode.NodeDeleted, AddressOf Node_Deleted

                If Not Me.CurrentTreeNode Is Nothing AndAlso Me.CurrentTreeNode.TreeView Is Nothing = False Then
                    Me.CurrentTreeNode.TreeView.HideSelection = True
                End If
            End If
            ' A tree node with no TreeView is no longer in a tree. The panel is cleared and True
            ' returned, and the new node is not shown.
            If Not tnCurrent Is Nothing AndAlso tnCurrent.TreeView Is Nothing Then
                ' this tree node has been removed
                Clear()
                Return (True)
            End If


            ' show any potential focus changes.
            Me.ParentContainer.SuspendLayout()
            Me.ParentContainer.IgnoreFocus = True

            Me.CurrentNode = qtnCurrent
            Me.CurrentTreeNode = tnCurrent
            ' Each node the studio's tabs show is a visit for its Back and Forward buttons.
            If VeltaLiaGlobals.Current.IStudioForm IsNot Nothing AndAlso VeltaLiaGlobals.Current.IStudioForm.TabManager Is Me Then VeltaLiaGlobals.Current.IStudioForm.TreeHistoryManager.AddNode(qtnCurrent)
            ' Makes the new selection visible in the tree even while the tree lacks focus, undoing
            ' the HideSelection set on the previous tree node above.
            If Me.CurrentTreeNode Is Nothing = False Then Me.CurrentTreeNode.TreeView.HideSelection = False

            ' Set the title bar
            Me.ParentContainer.Title = "Properties - " & Me.CurrentNode.TitleBarText

            With Me.CurrentNode.Name
                AddHandler .ValueChanged, AddressOf Name_ValuedChanged
            End With
            ' Add code to make sure it's deleted.
            AddHandler Me.mvarCurrentNode.NodeDeleted, AddressOf Node_Deleted

            ' Suspends drawing until we're done adding the tabs.

            SetLayoutState(True)


            ' remember which tab we should open initially
            ' doing this here also allows us to remember the
            ' last tab shown
            strTabName = String.Empty
            ' Keeps the tab the user was on, so switching nodes stays on, for example, the Files
            ' tab when the new node has one too.
            If Me.mvarCurrentTabControl.SelectedIndex >= 0 Then strTabName = Me.mvarCurrentTabControl.SelectedTab.Name

            ' A node's own ActiveTab wins and is used once. With Files selected and ActiveTab
            ' "Network", Network is picked and ActiveTab is reset to empty, so the next visit
            ' falls back to the selected tab.
            If Me.CurrentNode.ActiveTab <> String.Empty Then
                strTabName = Me.CurrentNode.ActiveTab
                Me.CurrentNode.ActiveTab = String.Empty
            End If

            ' clear current list of tabs
            With Me.mvarCurrentTabControl
                .TabPages.Clear()

                ' populate new tabs and set the tags so we can get back to this unit
                tabPropertyTabList = Me.CurrentNode.GetPropertyTabPages(Me)
                ' Each page gets the manager's DeveloperMode and the node. Assigning QtNode may
                ' run the page's OnQtNodeChanged before the page is added.
                For Each tabPropertyTab In tabPropertyTabList
                    tabPropertyTab.TabPage.UseVisualStyleBackColor = True
                    tabPropertyTab.DeveloperMode = Me.DeveloperMode
                    tabPropertyTab.QtNode = qtnCurrent
                    Dim showError As Boolean = False
                    Me.mvarCurrentTabControl.TabPages.Add(tabPropertyTab.TabPage)
                Next

                ' set the default tab
                If .TabPages.ContainsKey(strTabName) Then
                    ' Pages match by TabPage.Name, which TabName sets. If the wanted page already
                    ' sits at the selected index, for example index 0 after the rebuild, assigning
                    ' SelectedTab raises no Selecting event, so the page is rendered here.
                    If .TabPages.IndexOfKey(strTabName) = Me.mvarCurrentTabControl.SelectedIndex Then
                        ' Force a render since it won't fire an event.
                        RenderSelectedTabs()
                    End If
                    Me.mvarCurrentTabControl.SelectedTab = .TabPages(strTabName)
                Else
                    ' there is no SelectionChanged event fired unless we
                    ' are switching to a different tab so we'll force a
                    ' render here
                    RenderSelectedTabs()
                End If
            End With

            ' Shows the tab control again once all pages are in place and the selected page is
            ' rendered.
            SetLayoutState(False)

            ' show any potential focus changes.
            Me.ParentContainer.IgnoreFocus = False

            Me.ParentContainer.ResumeLayout()

            RaiseEvent CurrentNodeChanged(Me, EventArgs.Empty)
            Return (True)

        End Function

        ''' <summary>
        ''' Keeps the panel title in step when the shown node's name changes. The handler is
        ''' attached in SetCurrentNode.
        ''' </summary>
        Protected Sub Name_ValuedChanged(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
            Me.ParentContainer.Title = "Properties - " & Me.CurrentNode.TitleBarText
        End Sub

        ''' <summary>
        ''' Renders the selected page, or the first page when none is selected. ShowPage builds the
        ''' page on first use and reloads it from the node.
        ''' </summary>
        Private Sub RenderSelectedTabs()
            If Me.mvarCurrentTabControl Is Nothing Then Exit Sub
            If mvarCurrentTabControl.TabPages.Count = 0 Then Exit Sub

            Dim tp As TabPage = Nothing
            If mvarCurrentTabControl.SelectedTab Is Nothing Then
                tp = mvarCurrentTabControl.TabPages(0)
            Else
                tp = mvarCurrentTabControl.SelectedTab
            End If
            Dim tpp As VeltaLiaPropertyTabPage = CType(tp.Tag, VeltaLiaPropertyTabPage)

            ' render the tab
            tpp.ShowPage()
        End Sub

        ''' <summary>
        ''' Hides and shows the control instead of suspending layout, so pages being added and built
        ''' are never drawn half-ready.
        ''' </summary>
        Public Sub SetLayoutState(ByVal boolSuspendLayout As Boolean)
            If Me.mvarCurrentTabControl Is Nothing Then Exit Sub
            If boolSuspendLayout Then
                Me.mvarCurrentTabControl.Hide()
            Else
                Me.mvarCurrentTabControl.Show()
            End If
        End Sub

        ''' <summary>
        ''' Runs for every tab selection, so each visit reloads the page from the node through
        ''' ShowPage.
        ''' </summary>
        Private Sub TabControls_SelectingItem(ByVal sender As Object, ByVal e As TabControlCancelEventArgs)
            ' When the user clicks on a tab, we need to see if validations are required.
            If e.TabPage Is Nothing Then Exit Sub
            Dim tpp As VeltaLiaPropertyTabPage = CType(e.TabPage.Tag, VeltaLiaPropertyTabPage)

            tpp.ShowPage()
        End Sub

        Private Sub TabControls_DeselectingItem(ByVal sender As Object, ByVal e As TabControlCancelEventArgs)
            ' When the user clicks on a tab, we need to see if validations are required.
            If e.TabPage Is Nothing Then Exit Sub
            Dim tpp As VeltaLiaPropertyTabPage = CType(e.TabPage.Tag, VeltaLiaPropertyTabPage)

            ' Cancelling Deselecting keeps the user on a dirty page that was cancelled, failed
            ' validation or failed to save. The target tab's Selecting, and so its ShowPage, then
            ' never runs.
            e.Cancel = Not SwitchActivePage(tpp)

        End Sub

        ''' <summary>
        ''' Asks about saving only when the page is dirty and ConfirmSave is True. Cancel is offered
        ''' only when boolAllowCancel is set. Without it, only a failed validation or a non-empty save
        ''' error returns False.
        ''' </summary>
        Protected Function ValidateAndSaveActivePage(ByVal propertyTab As VeltaLiaPropertyTabPage, ByVal boolAllowCancel As Boolean, ByRef strError As String) As Boolean
            Dim dlgr As DialogResult
            Dim mbs As MessageBoxButtons

            ' Example: with a dirty page and ConfirmSave False, dlgr stays Yes, so the page is
            ' validated and saved without a prompt. With a prompt answered No, the result is True
            ' and nothing is saved.
            If propertyTab.IsPageDirty() Then
                dlgr = System.Windows.Forms.DialogResult.Yes
                If propertyTab.ConfirmSave() Then
                    mbs = MessageBoxButtons.YesNo
                    If boolAllowCancel Then mbs = MessageBoxButtons.YesNoCancel
                    dlgr = Application.VeltaLiaMessageBox.ShowConfirmMessage("Do you want to save your changes to these properties?", mbs, MessageBoxIcon.Question)
                    If dlgr = System.Windows.Forms.DialogResult.Cancel Then
                        Return False
                    End If
                End If
                If dlgr = System.Windows.Forms.DialogResult.Yes Then
                    If propertyTab.ValidatePage() Then
                        strError = propertyTab.SavePageToNode()
                        If strError <> String.Empty Then
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Unlike ValidateAndSaveActivePage, the prompt always offers Cancel. HidePage runs only
        ''' when the result is True, so a vetoed page stays active.
        ''' </summary>
        Protected Function SwitchActivePage(ByVal propertyTab As VeltaLiaPropertyTabPage) As Boolean
            Dim blnReturn As Boolean = True
            If propertyTab.IsPageDirty() Then
                Dim dlgr As DialogResult = System.Windows.Forms.DialogResult.Yes
                If propertyTab.ConfirmSave() Then
                    dlgr = System.Windows.Forms.MessageBox.Show("Do you want to save your changes to these properties?", "Save Changes", _
                                            System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Question)
                End If
                If dlgr = System.Windows.Forms.DialogResult.Cancel Then
                    blnReturn = False
                Else
                    If dlgr = System.Windows.Forms.DialogResult.Yes Then
                        If propertyTab.ValidatePage() Then
                            Dim err = propertyTab.SavePageToNode()
                            ' Any non-empty string from SavePageToNode counts as a failed save,
                            ' and the error text itself is discarded here.
                            blnReturn = err.Equals(String.Empty)
                        Else
                            blnReturn = False
                        End If
                    End If
                End If
            End If
            If blnReturn Then
                ' if tab is still showing, call hide
                propertyTab.HidePage()
            End If
            Return blnReturn
        End Function

        ''' <summary>
        ''' Prompts and saves like a tab switch, and hides the page on success. With no selected tab
        ''' the result is True. The tab control must be bound.
        ''' </summary>
        Public Function SaveActivePage() As Boolean
            If Not Me.mvarCurrentTabControl.SelectedTab Is Nothing Then
                Dim tpp As VeltaLiaPropertyTabPage = CType(Me.mvarCurrentTabControl.SelectedTab.Tag, VeltaLiaPropertyTabPage)
                Return Me.SwitchActivePage(tpp)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Only the selected page is checked; dirty pages on other tabs are not counted.
        ''' </summary>
        Public Function IsDirty() As Boolean
            If Not Me.mvarCurrentTabControl Is Nothing AndAlso Me.mvarCurrentTabControl.TabPages.Count > 0 AndAlso Not Me.mvarCurrentTabControl.SelectedTab Is Nothing Then
                Dim tpp As VeltaLiaPropertyTabPage = CType(Me.mvarCurrentTabControl.SelectedTab.Tag, VeltaLiaPropertyTabPage)
                Return tpp.IsPageDirty
            End If
            Return False
        End Function

        ''' <summary>
        ''' The deleted node is not saved: the active page is hidden and the pages are removed
        ''' without a prompt. CurrentNode keeps pointing at the deleted node.
        ''' </summary>
        Protected Sub Node_Deleted(ByVal sender As Object, ByVal e As EventArgs)
            ' was the handle was deleted so we don't need to save any tabs first.
            If Me.mvarCurrentTabControl.SelectedIndex >= 0 Then
                Dim tpp As VeltaLiaPropertyTabPage = CType(Me.mvarCurrentTabControl.SelectedTab.Tag, VeltaLiaPropertyTabPage)
                tpp.HidePage()
            End If
            Me.mvarCurrentTabControl.TabPages.Clear()
            mvarPanel.Title = "Properties"
        End Sub

        Public Function SetActiveTabPage(ByVal tp As TabPage) As Boolean
            mvarCurrentTabControl.SelectedTab = tp
            ' Returns False when Deselecting was cancelled, for example when the user chose Cancel
            ' on a dirty page, because SelectedTab then stays on the old tab.
            Return mvarCurrentTabControl.SelectedTab Is tp
        End Function

        Public Function SetActiveTabPage(ByVal strTabPageName As String) As Boolean
            Dim tp As TabPage


            For Each tp In mvarCurrentTabControl.TabPages
                ' Names match case-insensitively, so "files" finds the Files tab. True is returned
                ' once the selection is assigned, even if Deselecting then kept the old tab.
                If tp.Name.ToLower = strTabPageName.ToLower Then
                    mvarCurrentTabControl.SelectedTab = tp
                    Return True
                End If
            Next

            Return False

        End Function

    End Class

#End Region

#Region " Tab Page "

    ''' <summary>
    ''' Wraps one TabPage for a node. A subclass overrides CreatePage to build controls once,
    ''' LoadPageFromNode to fill them, and the dirty, validate and save hooks that the manager calls
    ''' on switch.
    ''' </summary>
    Public MustInherit Class VeltaLiaPropertyTabPage

#Region " Member Variables "
        Private WithEvents mvarTabPage As TabPage = New TabPage
        Private mvarTabName As String = String.Empty
        Private mvarCacheKey As String = String.Empty
        Private mvarPreferredLocation As VeltaLiaPropertyTabPageLocation = VeltaLiaPropertyTabPageLocation.Unknown
        Private mvarIsCreated As Boolean = False
        Private mvarQtNode As VeltaLiaNode
        ''' <summary>
        ''' Backs DeveloperMode.
        ''' </summary>
        Private mvarAdminMode As Boolean

#End Region

#Region " Constructors "

        Public Sub New()
            ' The manager's CType(tp.Tag, VeltaLiaPropertyTabPage) casts depend on this. A TabPage
            ' added to the control by any other means would break them.
            Me.mvarTabPage.Tag = Me
            Me.mvarTabPage.UseVisualStyleBackColor = True
            Me.mvarTabPage.BackColor = Color.Transparent

        End Sub

#End Region

#Region " Properites "
        Public Property DeveloperMode() As Boolean
            Get
                Return Me.mvarAdminMode
            End Get
            Set(ByVal Value As Boolean)
                Me.mvarAdminMode = Value
            End Set
        End Property
        Public Property CacheKey() As String
            Get
                Return Me.mvarCacheKey
            End Get
            Set(ByVal Value As String)
                Me.mvarCacheKey = Value
            End Set
        End Property

        Public Property PreferredLocation() As VeltaLiaPropertyTabPageLocation
            Get
                Return Me.mvarPreferredLocation
            End Get
            Set(ByVal Value As VeltaLiaPropertyTabPageLocation)
                Me.mvarPreferredLocation = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting the name also sets the TabPage's Name and caption. Name is the key
        ''' SetCurrentNode uses to restore the selected tab.
        ''' </summary>
        Public Property TabName() As String
            Get
                Return Me.mvarTabName
            End Get
            Set(ByVal value As String)
                Me.mvarTabName = value
                Me.TabPage.Name = value
                Me.TabPage.Text = value
            End Set
        End Property

        Public ReadOnly Property TabPage() As TabPage
            Get
                Return Me.mvarTabPage
            End Get
        End Property

        Public Property QtNode() As VeltaLiaNode
            Get
                Return Me.mvarQtNode
            End Get
            Set(ByVal value As VeltaLiaNode)
                ' When no node is held yet, any assignment, even Nothing, sets the node and runs
                ' OnQtNodeChanged. Later, only a node that differs by Equals does.
                If (Me.mvarQtNode Is Nothing OrElse Me.mvarQtNode.Equals(value) = False) Then
                    Me.mvarQtNode = value
                    Me.OnQtNodeChanged()
                End If
            End Set
        End Property
        Public Property IsCreated() As Boolean
            Get
                Return Me.mvarIsCreated
            End Get
            Set(ByVal Value As Boolean)
                Me.mvarIsCreated = Value
            End Set
        End Property


#End Region


        Public Overridable Sub OnQtNodeChanged()
        End Sub

        Public Overridable Function CreatePage() As String
            Dim strError As String = String.Empty
            Me.IsCreated = True
            Return strError
        End Function

        Public Overridable Function LoadPageFromNode() As String
            Return String.Empty
        End Function

        ''' <summary>
        ''' Defaults are a prompt before saving, accepted validation and a never-dirty page, so a
        ''' page with no overrides never prompts or saves.
        ''' </summary>
        Public Overridable Function ConfirmSave() As Boolean
            Return True
        End Function

        Public Overridable Function SavePageToNode() As String
            Return String.Empty
        End Function

        Public Overridable Function ValidatePage() As Boolean
            Return True
        End Function

        Public Overridable Function IsPageDirty() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Builds the page once by IsCreated, then reloads it from the node on every call. The
        ''' strings from CreatePage and LoadPageFromNode are discarded, and the result is always an
        ''' empty string.
        ''' </summary>
        Public Overridable Function ShowPage() As String
            Dim strError As String = String.Empty
            Me.TabPage.SuspendLayout()

            If Not Me.IsCreated Then
                ' create the page
                Me.CreatePage()
                Me.IsCreated = True
            End If
            Me.LoadPageFromNode()
            Me.TabPage.ResumeLayout()
            Return strError
        End Function

        Public Overridable Sub HidePage()

        End Sub

    End Class

#End Region

#Region "Tab Names"

    ''' <summary>
    ''' Fixed tab names. Used as TabName, they become the TabPage Name that SetCurrentNode and
    ''' SetActiveTabPage match against.
    ''' </summary>
    Public Class VeltaLiaPropertyTabNames
        Public Const SystemTabName As String = "System"
        Public Const FilesTabName As String = "Files"
        Public Const EmailsTabName As String = "Emails"
        Public Const DetailsTabName As String = "Details"
        Public Const CompilerTabName As String = "Compiler"
        Public Const NetworkTabName As String = "Network"

        Public Const HardwareTabName As String = "Hardware"
        Public Const SoftwareTabName As String = "Software"
        Public Const StationTabName As String = "Station"
        Public Const GraphicsTabName As String = "Graphics"
        Public Const LicenseTabName As String = "License"
    End Class
#End Region

End Namespace
