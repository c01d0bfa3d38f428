' Binds a tree view to a project graph and keeps the two in step. LoadFromGraph and LoadTree build
' tree nodes recursively from graph nodes, ReloadTreeNode resyncs one level of children, and
' expand and collapse events write their state back to the data nodes. A selection change does not
' reach the property tabs at once: it passes through a 100 ms timer that waits for the selection
' to settle. A label edit is always cancelled first and restarted by a 10 ms timer, so the user
' edits the raw name. DragOver decides between dropping into a node and inserting above or below
' it, and stores that choice in fields that DragDrop reads later.
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Node
Imports Aldenor.Types.SwString
Imports Aldenor.Windows.Forms

Namespace UI.Tree

    ''' <summary>
    ''' Nearly every handler and loader is Overridable, so a derived manager can replace one step
    ''' while keeping the shared fields and timers below.
    ''' </summary>
    Public Class VeltaLiaTreeViewManager
        Implements IVeltaLiaMenuContext
        ''' <summary>
        ''' A drag counts as insert above or below a node when the cursor is within this many pixels
        ''' of its top or bottom edge. For a node at Y=40 with height 16, cursor Y 36 to 44 gives
        ''' Above, 52 to 60 gives Below, and 45 to 51 drops into the node.
        ''' </summary>
        Private Const INT_IBAR_THRESHOLD_PIXELS As Integer = 4
        ''' <summary>
        ''' Must be set, normally through LoadFromGraph, before keys, drags or selection reach the
        ''' handlers, because they read its ParentProject without a null check.
        ''' </summary>
        Private mvarCurrentGraph As VeltaLiaProjectGraph
        ''' <summary>
        ''' Declared WithEvents so the Handles clauses below attach to whichever tree is assigned
        ''' through ManagedTree.
        ''' </summary>
        Protected WithEvents mvarManagedTree As VeltaLiaTreeView
        ''' <summary>
        ''' The node the context menu was last built for. ContextMenu_OnClick and
        ''' PerformDeleteChildItems act on this node rather than re-reading the selection.
        ''' </summary>
        Protected mvarCurrentNode As VeltaLiaTreeNode
        ''' <summary>
        ''' One-shot timer that restarts a label edit after tvManagedTree_BeforeEdit has cancelled
        ''' the first attempt.
        ''' </summary>
        Protected WithEvents mvarTimer As Timer
        ''' <summary>
        ''' True only between tmTimer_Tick and the next BeforeLabelEdit. That one edit is allowed
        ''' through, and the flag is then cleared.
        ''' </summary>
        Protected mvarLableEdit As Boolean
        ''' <summary>
        ''' The node currently painted with highlight colours during a drag. It is reset when the
        ''' target changes or when the drag leaves the tree.
        ''' </summary>
        Protected mvarHighlightedNode As VeltaLiaTreeNode
        ''' <summary>
        ''' Raised by ReloadTreeNode so that selection changes caused by removing and adding tree
        ''' nodes do not retarget the property tabs.
        ''' </summary>
        Protected mvarIgnoreSelects As Boolean = False
        Private mvarPropertyTabManager As PropertyTabs.VeltaLiaPropertyTabManager
        ''' <summary>
        ''' Set by HandleTreeNodeDragOver only while the cursor is in an I-bar zone. Nothing means
        ''' the drop goes into the node under the cursor. HandleTreeNodeDragDrop reads this field
        ''' and the next two.
        ''' </summary>
        Protected DragDropMoveToParentTreeNode As VeltaLiaTreeNode
        Protected DragDropMoveRelativeToTreeNode As VeltaLiaTreeNode  'Considering moving this into VeltaLiaTreeNode, maybe a ".Tag" - a different system control?
        Protected DragDropMoveRelativePosition As VeltaLiaNodeMovePosition
        Private mvarContextMenu As ContextMenuStrip
        ''' <summary>
        ''' Created on first use by StartSetPropertyTabNodeTimer. Its Tag holds the node that was
        ''' selected when the countdown last restarted.
        ''' </summary>
        Private mvarSelectNodeTimer As Timer


        ''' <summary>
        ''' Label editing is switched on here, but tvManagedTree_BeforeEdit lets an edit through
        ''' only when it comes from the edit timer. The context menu starts empty and is rebuilt on
        ''' each right-click.
        ''' </summary>
        Public Sub New(tvTree As VeltaLiaTreeView)
            ManagedTree = tvTree
            ManagedTree.HideSelection = True
            ManagedTree.ShowLines = True
            ManagedTree.LabelEdit = True
            ManagedTree.AllowDrop = True
            ManagedTree.FullRowSelect = True
            mvarTimer = New Timer
            ' Short delay so the restarted edit begins after the tree has finished handling the
            ' cancelled one.
            mvarTimer.Interval = 10
            mvarLableEdit = False
            ManagedTree.HotTracking = True
            ContextMenu = New ContextMenuStrip
        End Sub

        Public Property CurrentGraph() As VeltaLiaProjectGraph
            Get
                Return mvarCurrentGraph
            End Get
            Set(ByVal value As VeltaLiaProjectGraph)
                mvarCurrentGraph = value
            End Set
        End Property

        Public Property CurrentNode() As VeltaLiaTreeNode
            Get
                Return mvarCurrentNode
            End Get
            Set(ByVal value As VeltaLiaTreeNode)
                mvarCurrentNode = value
            End Set
        End Property

        Public Property ManagedTree() As VeltaLiaTreeView
            Get
                Return mvarManagedTree
            End Get
            Set(ByVal value As VeltaLiaTreeView)
                mvarManagedTree = value
            End Set
        End Property

        Public Property PropertyTabManager() As PropertyTabs.VeltaLiaPropertyTabManager
            Get
                Return mvarPropertyTabManager
            End Get
            Set(ByVal value As PropertyTabs.VeltaLiaPropertyTabManager)
                mvarPropertyTabManager = value
            End Set
        End Property

        Public Property ContextMenu() As ContextMenuStrip
            Get
                Return mvarContextMenu
            End Get
            Set(ByVal value As ContextMenuStrip)
                mvarContextMenu = value
            End Set
        End Property

        Public Property SelectNodeTimer() As Timer
            Get
                Return mvarSelectNodeTimer
            End Get
            Set(ByVal value As Timer)
                mvarSelectNodeTimer = value
            End Set
        End Property

        ''' <summary>
        ''' Clears only the tree's nodes. The current graph and the property tabs keep their values.
        ''' </summary>
        Public Overridable Sub CloseTree()
            Me.ManagedTree.Nodes.Clear()
        End Sub

        ''' <summary>
        ''' A null root is ignored. The whole subtree is built before the root is added, and this
        ''' happens between BeginUpdate and EndUpdate so the tree repaints once. Each call adds
        ''' another root, so call CloseTree first to replace the contents.
        ''' </summary>
        Public Overridable Sub LoadTree(ByVal qtnRoot As VeltaLiaGraphNode)
            If qtnRoot Is Nothing Then Exit Sub
            Dim tnTreeNode As New VeltaLiaTreeNode(qtnRoot, Me)
            Me.ManagedTree.BeginUpdate()
            Me.LoadTreeNode(tnTreeNode, qtnRoot)
            Me.ManagedTree.Nodes.Add(tnTreeNode)
            Me.ManagedTree.EndUpdate()
        End Sub

        ''' <summary>
        ''' The graph is stored before loading because later handlers read
        ''' CurrentGraph.ParentProject.
        ''' </summary>
        Public Sub LoadFromGraph(pgGraph As VeltaLiaProjectGraph, qtRootNode As VeltaLiaGraphNode)
            CurrentGraph = pgGraph
            LoadTree(qtRootNode)
        End Sub

        ''' <summary>
        ''' Recurses depth-first through AddNode, so one call loads the entire subtree. The saved
        ''' expanded state is applied after the children exist, so expanding shows them.
        ''' </summary>
        Public Overridable Sub LoadTreeNode(tnTreeNode As VeltaLiaTreeNode,
                                            qtnDataNode As VeltaLiaGraphNode)
            Dim qtnChildDataNodes As VeltaLiaGraphNodeList = qtnDataNode.GetChildNodes()
            For Each qtnChildDataNode As VeltaLiaGraphNode In qtnChildDataNodes
                Me.AddNode(tnTreeNode, qtnChildDataNode)
            Next
            If qtnDataNode.IsExpanded Then tnTreeNode.Expand()
        End Sub

        ''' <summary>
        ''' Unlike LoadTree, the child is attached to its parent before its own children are loaded.
        ''' </summary>
        Public Overridable Sub AddNode(tnParent As VeltaLiaTreeNode,
                                       qtnChildDataNode As VeltaLiaGraphNode)
            Dim tnChildTreeNode As New VeltaLiaTreeNode(qtnChildDataNode, Me)
            tnParent.Nodes.Add(tnChildTreeNode)
            Me.LoadTreeNode(tnChildTreeNode, qtnChildDataNode)
        End Sub

        ''' <summary>
        ''' Walks the data children in order and compares each one, by QTNID, with the tree child at
        ''' the same index. Matching children are kept as they are, and their own subtrees are not
        ''' revisited. At the first mismatch, that tree child and every later one are removed, and
        ''' all remaining data children are appended fresh. For example, with tree A,B,C and data
        ''' A,D,C, A is kept, then B and C are removed and new D and C nodes are added.
        ''' </summary>
        Public Overridable Sub ReloadTreeNode(tnTreeNode As VeltaLiaTreeNode, qtnDataNode As VeltaLiaGraphNode)
            mvarIgnoreSelects = True
            Dim intChildIndex As Integer = 0
            Dim boolTailUpdateStarted As Boolean = False
            For Each qtnChildDataNode As VeltaLiaGraphNode In qtnDataNode.GetChildNodes()
                If boolTailUpdateStarted Then
                    AddNode(tnTreeNode, qtnChildDataNode)
                Else
                    Dim tnChildTreeNode As VeltaLiaTreeNode = Nothing
                    ' The index may be past the last tree child when the data has gained children.
                    ' In that case tnChildTreeNode stays Nothing and is treated as a mismatch.
                    If tnTreeNode.Nodes.Count - 1 >= intChildIndex Then tnChildTreeNode = tnTreeNode.Nodes(intChildIndex)
                    If Not tnChildTreeNode Is Nothing AndAlso tnChildTreeNode.DataNode.QTNID.Equals(qtnChildDataNode.QTNID) Then
                        'Leave as is
                    Else
                        'Something's changed, remove this and the rest
                        'currently no accounting for MOVE (and modify)
                        While tnChildTreeNode IsNot Nothing
                            ' RemoveAt at a fixed index shifts later siblings down, so this loop
                            ' removes every tree child from intChildIndex onward.
                            tnTreeNode.Nodes.RemoveAt(intChildIndex)
                            tnChildTreeNode = Nothing
                            If tnTreeNode.Nodes.Count - 1 >= intChildIndex Then tnChildTreeNode = tnTreeNode.Nodes(intChildIndex)
                        End While
                        AddNode(tnTreeNode, qtnChildDataNode)
                        ' From here on every remaining data child goes straight to AddNode, and
                        ' intChildIndex is no longer used.
                        boolTailUpdateStarted = True
                    End If
                    intChildIndex += 1
                End If
            Next
            ' Trims surplus tree children when the data has fewer children. With tree A,B,C and
            ' data A,B, the loop above keeps A and B, and this removes C at index 2.
            While qtnDataNode.GetChildNodes.Count < tnTreeNode.Nodes.Count
                tnTreeNode.Nodes.RemoveAt(qtnDataNode.GetChildNodes.Count)
            End While

            If qtnDataNode.IsExpanded Then tnTreeNode.Expand()
            ' Only the parent's images are refreshed here. New children get theirs when they are
            ' constructed.
            tnTreeNode.SetImageKeys()
            mvarIgnoreSelects = False
        End Sub

        ''' <summary>
        ''' Collapse and expand write back to the data node, so LoadTreeNode and ReloadTreeNode can
        ''' restore the state later.
        ''' </summary>
        Private Sub mvarManagedTree_AfterCollapse(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles mvarManagedTree.AfterCollapse
            Dim tnTreeNode As VeltaLiaTreeNode = e.Node
            tnTreeNode.DataNode.IsExpanded = False
        End Sub

        Private Sub mvarManagedTree_AfterExpand(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles mvarManagedTree.AfterExpand
            Dim stntSelected As VeltaLiaTreeNode = e.Node
            stntSelected.DataNode.IsExpanded = True
        End Sub

        ''' <summary>
        ''' Selection always goes through the timer, so quick arrow-key moves load the property tabs
        ''' only once the selection stops changing.
        ''' </summary>
        Public Overridable Sub tvManagedTree_NodeSelected(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles mvarManagedTree.AfterSelect
            Dim tnSelectedNode As VeltaLiaTreeNode = e.Node
            SetPropertyTabNode(True)
        End Sub

        ''' <summary>
        ''' When focus returns to the tree by a click on the node that is already selected, and the
        ''' property tabs show a different data node, they are resynced. The parent control must be
        ''' an VeltaLiaPanel.
        ''' </summary>
        Public Overridable Sub tvManagedTree_TreeSelected(sender As Object, e As System.EventArgs) Handles mvarManagedTree.GotFocus
            ' SetPropertyTabNode raises IgnoreFocus while it loads, so the Select call there does
            ' not re-enter this handler.
            Dim pnlParent As VeltaLiaPanel = ManagedTree.Parent
            If pnlParent.IgnoreFocus Then Exit Sub
            ' The cursor position at the moment focus arrives identifies the node that was
            ' clicked.
            Dim ptMouse As Point = ManagedTree.PointToClient(Cursor.Position)
            Dim nodSubTreeNode As TreeNode = ManagedTree.GetNodeAt(ptMouse)
            If nodSubTreeNode IsNot Nothing AndAlso nodSubTreeNode.Equals(ManagedTree.SelectedNode) AndAlso PropertyTabManager.CurrentNode IsNot Nothing Then
                ' Compares data nodes, not tree nodes, because the tabs track the data node they
                ' display.
                If Not PropertyTabManager.CurrentNode.Equals(CType(nodSubTreeNode, VeltaLiaTreeNode).DataNode) Then
                    SetPropertyTabNode(True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' F2 and Delete are refused for read-only projects. The Apps key rebuilds the context menu
        ''' for the selected node.
        ''' </summary>
        Public Overridable Sub tvManagedTree_KeyPressed(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles mvarManagedTree.KeyDown
            If e.KeyCode = Keys.F2 Then
                If Not CurrentGraph.ParentProject.IsReadOnly Then
                    ' BeginEdit triggers BeforeLabelEdit, which cancels this attempt and restarts
                    ' it through the edit timer.
                    If ManagedTree.SelectedNode IsNot Nothing Then ManagedTree.SelectedNode.BeginEdit()
                End If
            ElseIf e.KeyCode = Keys.Delete Then
                If Not CurrentGraph.ParentProject.IsReadOnly Then
                    PerformDelete()
                End If
            ElseIf e.KeyCode = Keys.Apps Then
                Dim tnCurrentNode As VeltaLiaTreeNode = ManagedTree.VeltaLiaSelectedNode
                ShowContextMenu(ManagedTree.VeltaLiaSelectedNode)
            End If
        End Sub

        ''' <summary>
        ''' Right-button double-clicks are ignored. The node under the mouse handles the
        ''' double-click through its data node.
        ''' </summary>
        Protected Overridable Sub tvManagedTree_DoubleClicked(sender As Object, e As System.EventArgs) Handles mvarManagedTree.DoubleClick
            If Control.MouseButtons = MouseButtons.Right Then Exit Sub
            ManagedTree.PointToClient(Control.MousePosition)
            Dim tnTreeNode As VeltaLiaTreeNode = ManagedTree.GetNodeAt(ManagedTree.PointToClient(Control.MousePosition))
            If tnTreeNode Is Nothing Then Exit Sub
            tnTreeNode.DataNode.OnDoubleClick()
        End Sub

        ''' <summary>
        ''' With boolUseTimer the work is deferred to the debounce timer. Otherwise it returns early
        ''' when there are no tabs, no selection, a reload in progress, or the tabs already show the
        ''' selected node.
        ''' </summary>
        Public Overridable Sub SetPropertyTabNode(Optional ByVal boolUseTimer As Boolean = False)
            If boolUseTimer Then
                StartSetPropertyTabNodeTimer()
            Else
                If PropertyTabManager Is Nothing Then Exit Sub
                If ManagedTree.VeltaLiaSelectedNode Is Nothing Then Exit Sub
                If mvarIgnoreSelects Then Exit Sub
                If ManagedTree.VeltaLiaSelectedNode.Equals(PropertyTabManager.CurrentTreeNode) Then Exit Sub
                Dim pnlParent As VeltaLiaPanel = ManagedTree.Parent
                ' Suppresses tvManagedTree_TreeSelected while Select, below, gives focus back to
                ' the tree.
                pnlParent.IgnoreFocus = True
                ManagedTree.BeginUpdate()
                ' Loading the tabs and reselecting the tree can end an active label edit, so it is
                ' reopened at the end.
                Dim boolIsEditing As Boolean = ManagedTree.SelectedNode.IsEditing
                ' The project is busy while the tabs load, so that a File > Close run by a DoEvents of the load (LoadFiles) is
                ' refused; the flag it had before is restored.
                Dim boolWasBusy As Boolean = CurrentGraph.ParentProject.ProjectIsBusy
                CurrentGraph.ParentProject.ProjectIsBusy = True
                PropertyTabManager.SetCurrentNode(ManagedTree.VeltaLiaSelectedNode.DataNode, "", ManagedTree.VeltaLiaSelectedNode)
                CurrentGraph.ParentProject.ProjectIsBusy = boolWasBusy
                'No idea why this is necessary, but it is....
                Me.ManagedTree.Select()
                pnlParent.IgnoreFocus = False
                ManagedTree.EndUpdate()
                ' Makes this tree the menu manager's current context, so edit-menu commands reach
                ' the Can and Perform functions below.
                VeltaLiaMenuManager.MenuManager.CurrentMenuContext = Me
                If boolIsEditing Then ManagedTree.SelectedNode.BeginEdit()
            End If
        End Sub

        Protected Overridable Sub SelectPropertyTabPage(strTabPageName As String)
            PropertyTabManager.SetActiveTabPage(strTabPageName)
        End Sub

        ''' <summary>
        ''' Fires 100 ms after the last restart. If the selection differs from the node stored in
        ''' Tag, the countdown restarts. For example, three Down presses 50 ms apart load the tabs
        ''' once, 100 ms after the last press.
        ''' </summary>
        Protected Sub SetPropertyTabNode_Tick(sender As Object, e As EventArgs)
            Dim tnTimerNode As VeltaLiaTreeNode = CType(SelectNodeTimer.Tag, VeltaLiaTreeNode)
            If Not Object.Equals(tnTimerNode, ManagedTree.VeltaLiaSelectedNode) Then
                'It's changed
                StartSetPropertyTabNodeTimer()
            Else
                'It hasn't changed
                SelectNodeTimer.Stop()
                SetPropertyTabNode(False)
            End If
        End Sub

        ''' <summary>
        ''' The handler is added only once, when the timer is first created. Stopping before Start
        ''' resets an active countdown instead of letting it fire early.
        ''' </summary>
        Protected Sub StartSetPropertyTabNodeTimer()
            If SelectNodeTimer Is Nothing Then
                SelectNodeTimer = New Timer
                AddHandler SelectNodeTimer.Tick, AddressOf SetPropertyTabNode_Tick
                SelectNodeTimer.Interval = 100
            End If
            If SelectNodeTimer.Enabled Then SelectNodeTimer.Stop()
            SelectNodeTimer.Start()
            SelectNodeTimer.Tag = ManagedTree.VeltaLiaSelectedNode
        End Sub

        ''' <summary>
        ''' Every user-started edit is cancelled, and the timer then reopens it with the text set to
        ''' the raw Name value. The reopened edit finds the flag set and proceeds.
        ''' </summary>
        Public Overridable Sub tvManagedTree_BeforeEdit(sender As Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles mvarManagedTree.BeforeLabelEdit
            If mvarLableEdit Then
                mvarLableEdit = False
            Else
                e.CancelEdit = True
                mvarTimer.Start()
            End If
        End Sub

        ''' <summary>
        ''' A trimmed, non-empty label is assigned to Name.Value, and a non-empty ErrorMessage
        ''' afterwards means the name was refused. An edit cancelled with Escape arrives with a
        ''' Nothing label, which VB compares equal to String.Empty, so the name is left unchanged.
        ''' </summary>
        Public Overridable Sub tvManagedTree_AfterEdit(sender As Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles mvarManagedTree.AfterLabelEdit
            Dim stntSelectedNode As VeltaLiaTreeNode = ManagedTree.SelectedNode
            If Not e.Label = String.Empty Then
                stntSelectedNode.DataNode.Name.Value = e.Label.Trim
                If Not stntSelectedNode.DataNode.Name.ErrorMessage = String.Empty Then
                    VeltaLiaMessageBox.ShowError("Unable to change name: " & stntSelectedNode.DataNode.Name.ErrorMessage)
                End If
            End If
            ' The text is always reset to DisplayText, and the edit is cancelled so the tree does
            ' not overwrite it with the typed label.
            stntSelectedNode.Text = stntSelectedNode.DataNode.DisplayText.Value
            e.CancelEdit = True

        End Sub

        Public Overridable Sub tmTimer_Tick(sender As Object, e As System.EventArgs) Handles mvarTimer.Tick
            mvarTimer.Stop()
            Dim stntSelectedNode As VeltaLiaTreeNode = Me.ManagedTree.SelectedNode
            ' Shows the plain Name for editing in place of DisplayText.
            stntSelectedNode.Text = stntSelectedNode.DataNode.Name.Value
            mvarLableEdit = True
            stntSelectedNode.BeginEdit()
        End Sub

        ''' <summary>
        ''' A right-click selects the node under the cursor, or clears the selection over empty
        ''' space, then rebuilds the menu. ShowContextMenu ignores Nothing.
        ''' </summary>
        Public Overridable Sub tvManagedTree_MouseClicked(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mvarManagedTree.MouseClick
            If e.Button = MouseButtons.Right Then
                Dim tnNode As VeltaLiaTreeNode = Me.ManagedTree.GetNodeAt(e.Location)
                Me.ManagedTree.SelectedNode = tnNode
                Me.ShowContextMenu(tnNode)
            End If
        End Sub

        ''' <summary>
        ''' Records the node in mvarCurrentNode for ContextMenu_OnClick. The items come from
        ''' VeltaLiaContextMenu for the system tree, and a new strip is built and attached to the
        ''' node each time.
        ''' </summary>
        Protected Overridable Sub ShowContextMenu(tvNode As VeltaLiaTreeNode)
            If tvNode Is Nothing Then Exit Sub
            mvarCurrentNode = tvNode
            'This is to prevent Overridable methods - I need this to be ours
            Dim EventHandlerToUse As New System.EventHandler(AddressOf ContextMenu_OnClick)
            Dim ctxItems As List(Of ToolStripItem)
            ctxItems = VeltaLiaContextMenu.CreateContextMenuItems(VeltaLiaTreeType.SystemTree, tvNode, EventHandlerToUse, ManagedTree.ImageList)
            ContextMenu = New ContextMenuStrip
            'Add the sub-menu items
            For Each itm As ToolStripItem In ctxItems
                ContextMenu.Items.Add(itm)
            Next
            tvNode.ContextMenuStrip = ContextMenu
        End Sub

        Protected Overridable Sub ContextMenu_Close(sender As Object, e As System.Windows.Forms.ToolStripDropDownClosedEventArgs)
        End Sub

        ''' <summary>
        ''' Sorts the child list with the comparer, removes every child from the parent, then
        ''' re-adds them in sorted order with no relative position. Refresh updates the parent
        ''' afterwards.
        ''' </summary>
        Public Sub ReorderChildNodes(qtParentNode As VeltaLiaGraphNode, comparer As IComparer(Of VeltaLiaGraphNode))
            Dim listChildNodes As VeltaLiaGraphNodeList = qtParentNode.GetChildNodes()
            listChildNodes.SetListIndex()
            listChildNodes.Sort(comparer)
            For Each qtnChild As VeltaLiaGraphNode In listChildNodes
                qtParentNode.RemoveChildNode(qtnChild)
            Next
            For Each qtnChild As VeltaLiaGraphNode In listChildNodes
                qtParentNode.AddChildNode(qtnChild, VeltaLiaNodeMovePosition.None, Nothing)
            Next
            qtParentNode.Refresh()
        End Sub

        ''' <summary>
        ''' Dispatches on the clicked item's Tag. A stencil master creates a child node, a reorder
        ''' item sorts the children, and a string names a command.
        ''' </summary>
        Public Overridable Sub ContextMenu_OnClick(sender As Object, e As System.EventArgs)
            Dim menuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            'Is this one of our tagged stencil masters sent to us?
            If TypeOf menuItem.Tag Is VeltaLiaStencilMaster Then
                ' The new node goes under the node the menu was built for.
                Dim strCreateError As String = CreateNewNode(mvarCurrentNode, menuItem.Tag)
                If Not strCreateError = String.Empty Then VeltaLiaMessageBox.ShowError(strCreateError)
            ElseIf TypeOf menuItem.Tag Is VeltaLiaContextMenu.ReorderMenuItem Then
                'Reorder hack - totally should be moved!
                Dim qtnReordering As VeltaLiaContextMenu.ReorderMenuItem = CType(menuItem.Tag, VeltaLiaContextMenu.ReorderMenuItem)
                mvarCurrentNode.DataNode.ReorderChildNodes(qtnReordering.Comparer)
            ElseIf TypeOf menuItem.Tag Is String Then
                Dim strMenuItemName As String = CType(menuItem.Tag, String)
                Select Case strMenuItemName
                    Case "Cut"
                        PerformCut()
                    Case "Copy"
                        PerformCopy()
                    Case "Duplicate"
                        SwForm.HourglassOn()
                        ' The copy is pasted into the node's parent, so the duplicate becomes a
                        ' sibling.
                        mvarCurrentNode.PerformCopy()
                        Dim strCopyError As String = ""
                        mvarCurrentNode.Parent.PerformPaste(Clipboard.GetDataObject(), strCopyError, True)
                        If Not strCopyError = String.Empty Then
                            SwForm.HourglassOff()
                            VeltaLiaMessageBox.ShowError(strCopyError)
                        End If
                        SwForm.HourglassOff()
                    Case "DuplicateX"
                        Dim frmDuplicateDialog As New frmDuplicateX
                        Dim dlgResult As DialogResult = frmDuplicateDialog.ShowDialog()
                        If dlgResult = DialogResult.OK Then
                            ' Pastes the clipboard copy once per requested duplicate, passing True
                            ' as the last argument only on the first paste. With 3 duplicates the
                            ' flags are True, False, False. The loop stops at the first error, and
                            ' with 0 nothing is pasted although the copy was still made.
                            Dim intDuplicates As Integer = Convert.ToInt32(frmDuplicateDialog.nudDuplicates.Value)
                            Dim intPasteCount As Integer = 1
                            Dim strCopyError As String = ""
                            SwForm.HourglassOn()
                            mvarCurrentNode.PerformCopy()
                            While intPasteCount <= intDuplicates
                                mvarCurrentNode.Parent.PerformPaste(Clipboard.GetDataObject(), strCopyError, intPasteCount = 1)
                                If Not strCopyError = String.Empty Then
                                    SwForm.HourglassOff()
                                    VeltaLiaMessageBox.ShowError(strCopyError)
                                    Exit While
                                End If
                                intPasteCount += 1
                            End While
                            SwForm.HourglassOff()
                        End If
                    Case "Paste"
                        Dim strPasteError As String = PerformPaste()
                        If Not strPasteError = String.Empty Then
                            VeltaLiaMessageBox.ShowError(strPasteError)
                        End If
                    Case "Delete"
                        PerformDelete()
                    Case "Delete Child Items"
                        ' The form title is derived from the menu item's text.
                        PerformDeleteChildItems(StrLeftBeforeLastString(menuItem.Text, "...", ""))
                    Case "Rename"
                        ' Goes through the same cancel-and-restart edit route as F2.
                        ManagedTree.SelectedNode.BeginEdit()
                    Case "Properties"
                        If Not PropertyTabManager Is Nothing Then SelectPropertyTabPage("Properties")
                    Case "Task Checklist"
                        Dim frmChecklist As New VeltaLiaFormTaskChecklist
                        frmChecklist.Initialize(mvarCurrentNode)
                        frmChecklist.Show()
                    Case "Property Sheet"
                        Dim frmPropertySheet As New VeltaLiaFormPropertySheet
                        frmPropertySheet.Initialize(mvarCurrentNode)
                        frmPropertySheet.PopulatePropertySheet()
                        frmPropertySheet.Show()
                    Case "Map Folder As Drive"
                        Dim frmMapFolder As New VeltaLiaFormMapDrive
                        frmMapFolder.Initialize(mvarCurrentNode.DataNode.FileManager.GetNodeFolderPath(True, False, ""))
                        frmMapFolder.ShowDialog()
                    Case "Download Files"
                        mvarCurrentNode.DataNode.DownloadAllFiles()
                End Select
            End If
            ' Climbs from the clicked item through its owner items until reaching the top level,
            ' or an item under a drop-down button. Hiding that item's owner closes the whole
            ' cascade of submenus.
            Dim tsParent As ToolStripItem = menuItem
            Do While Not tsParent.OwnerItem Is Nothing AndAlso Not TypeOf (tsParent.OwnerItem) Is ToolStripDropDownButton
                tsParent = tsParent.OwnerItem
            Loop
            tsParent.Owner.Hide()
        End Sub

        ''' <summary>
        ''' Returns an error text, or String.Empty on success. A group master is first resolved by
        ''' the parent to one concrete master, and if none is valid the method returns String.Empty
        ''' and creates nothing. If CreateNode returns a node together with an error text, the node
        ''' is not attached and String.Empty is returned.
        ''' </summary>
        Public Function CreateNewNode(tnParent As VeltaLiaTreeNode, master As VeltaLiaStencilMaster, Optional intMovePosition As VeltaLiaNodeMovePosition = VeltaLiaNodeMovePosition.None, Optional qtnMoveRelativeTo As VeltaLiaGraphNode = Nothing) As String
            Dim strCreateError As String = String.Empty
            'Assume that if it's a group, there's only ONE possible type to insert.
            'Otherwise, don't call this method.
            If master.IsGroup Then
                master = tnParent.DataNode.GetValidMasterFromMasterGroup(master)
                If master Is Nothing Then Return String.Empty
            End If
            Dim qtNewNode As VeltaLiaGraphNode = CurrentGraph.CreateNode(master, strCreateError)
            If qtNewNode Is Nothing Then Return strCreateError
            If strCreateError = String.Empty Then
                tnParent.DataNode.AddChildNode(qtNewNode, intMovePosition, qtnMoveRelativeTo)
                ' The loop below relies on this refresh having produced a tree node for the new
                ' child under tnParent.
                tnParent.DataNode.Refresh()
                'Find this child (this will cause population of its children, namely activities).
                tnParent.Expand()
                For Each tnNode As VeltaLiaTreeNode In tnParent.Nodes
                    If tnNode.DataNode.QTNID.Equals(qtNewNode.QTNID) Then
                        ' The new node is selected and its edit started, which routes through the
                        ' delayed edit so the user can name it at once.
                        ManagedTree.SelectedNode = tnNode
                        tnNode.BeginEdit()
                    End If
                Next
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Only left-button drags start. The dragged node is registered on the application
        ''' clipboard as a Cut, so a drop inside the tree moves it.
        ''' </summary>
        Public Overridable Sub tvManagedTree_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles mvarManagedTree.ItemDrag
            If Not e.Button = MouseButtons.Left Then Exit Sub
            Dim tnDraggedNode As VeltaLiaTreeNode = e.Item

            'Keep the hilight of the previous drop point from being on
            ManagedTree.SelectedNode = tnDraggedNode
            mvarHighlightedNode = Nothing
            'Set up the clipboard
            Dim clpParams As VeltaLiaClipboardParameters = tnDraggedNode.GetClipboardParams()
            VeltaLiaClipboard.SetClipboardParams(tnDraggedNode, clpParams, VeltaLiaClipboardAction.Cut)
            ManagedTree.BeginUpdate()
            ' DoDragDrop does not return until the drop or cancel. DragOver and DragDrop run
            ' during this call.
            ManagedTree.DoDragDrop(clpParams, DragDropEffects.All)
            ManagedTree.EndUpdate()
        End Sub

        Public Overridable Sub tvManagedTree_GiveFeedBack(sender As Object, e As System.Windows.Forms.GiveFeedbackEventArgs) Handles mvarManagedTree.GiveFeedback
            e.UseDefaultCursors = True
        End Sub

        ''' <summary>
        ''' External data goes through the highlight path here, while tree nodes and stencil masters
        ''' get the insert logic in HandleTreeNodeDragOver.
        ''' </summary>
        Public Overridable Sub tvManagedTree_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles mvarManagedTree.DragOver
            'Allow dropping of the node onto this node
            Dim dataObjectType As VeltaLiaDataObjectType = VeltaLiaClipboard.GetDataObjectType(e.Data)
            Select Case dataObjectType
                ' External data such as text, files and mail attachments is offered as Copy over
                ' a node. The highlight is redrawn only when the node under the cursor changes.
                Case VeltaLiaDataObjectType.Text, VeltaLiaDataObjectType.FileDrop, VeltaLiaDataObjectType.FileDropWithFolders,
                    VeltaLiaDataObjectType.OutlookEmailAttachment, VeltaLiaDataObjectType.OutlookAttachments,
                    VeltaLiaDataObjectType.SwChartCreateFile
                    e.Effect = DragDropEffects.Copy
                    Dim ptMouse As Point = ManagedTree.PointToClient(New Point(e.X, e.Y))
                    Dim tnTargetTreeNode As VeltaLiaTreeNode = ManagedTree.GetNodeAt(ptMouse)
                    ' Over empty space the effect is None, but the old highlight is still cleared
                    ' because the target has changed to Nothing.
                    If tnTargetTreeNode Is Nothing Then e.Effect = DragDropEffects.None
                    If Not mvarHighlightedNode Is Nothing AndAlso mvarHighlightedNode.Equals(tnTargetTreeNode) Then
                        'No changes.
                    Else
                        ResetPreviousSelectedNode()
                        mvarHighlightedNode = tnTargetTreeNode
                        HighlightSelectedNode()
                    End If
                Case VeltaLiaDataObjectType.TreeNode, VeltaLiaDataObjectType.TreeNodeFromOtherStudio, VeltaLiaDataObjectType.StencilMaster
                    HandleTreeNodeDragOver(e, dataObjectType)
            End Select
        End Sub

        ''' <summary>
        ''' Each rejection turns off the I-bar, clears the highlight and sets the effect to None.
        ''' Then the cursor's distance from the target's top and bottom edges chooses between insert
        ''' above, insert below and drop into.
        ''' </summary>
        Protected Overridable Sub HandleTreeNodeDragOver(ByVal e As System.Windows.Forms.DragEventArgs,
                                                         ByVal dataObjectType As VeltaLiaDataObjectType)
            'If the .DataNode.DontAllowDrag, reject all drags
            'If the Node.DontAllowDrag, then reject dragging over this

            If CurrentGraph.ParentProject.IsReadOnly Then
                ManagedTree.TurnIBarOff()
                If Not mvarHighlightedNode Is Nothing Then ResetPreviousSelectedNode()
                e.Effect = DragDropEffects.None
                ManagedTree.EndUpdate()
                Exit Sub
            End If
            If dataObjectType = VeltaLiaDataObjectType.TreeNode Then
                ' For an in-tree drag this is the node registered by tvManagedTree_ItemDrag.
                Dim tnDraggedNode As VeltaLiaTreeNode = VeltaLiaClipboard.CurrentObject
                If tnDraggedNode.DataNode.DontAllowDrag Then
                    ManagedTree.TurnIBarOff()
                    If Not mvarHighlightedNode Is Nothing Then ResetPreviousSelectedNode()
                    e.Effect = DragDropEffects.None
                    ManagedTree.EndUpdate()
                    Exit Sub
                End If
            End If
            If dataObjectType = VeltaLiaDataObjectType.TreeNodeFromOtherStudio Then
                ' A node dragged from another instance is described only by the system clipboard.
                ' It is rejected when its stencil master name is unknown here or when that
                ' master's sample instance forbids dragging.
                Dim clpParams As New VeltaLiaClipboardParameters(Clipboard.GetDataObject)
                Dim sndSamplerNode As VeltaLiaStencilMaster = VeltaLiaStencilMasterList.FindStencilMasterByName(clpParams.StencilMasterName)
                If sndSamplerNode Is Nothing Then
                    ManagedTree.TurnIBarOff()
                    If Not mvarHighlightedNode Is Nothing Then ResetPreviousSelectedNode()
                    e.Effect = DragDropEffects.None
                    ManagedTree.EndUpdate()
                    Exit Sub
                End If
                If sndSamplerNode.SampleInstance.DontAllowDrag Then
                    ManagedTree.TurnIBarOff()
                    If Not mvarHighlightedNode Is Nothing Then ResetPreviousSelectedNode()
                    e.Effect = DragDropEffects.None
                    ManagedTree.EndUpdate()
                    Exit Sub
                End If
            End If

            Dim ptMouse As Point = ManagedTree.PointToClient(New Point(e.X, e.Y))
            Dim tnTargetTreeNode As VeltaLiaTreeNode = ManagedTree.GetNodeAt(ptMouse)
            If tnTargetTreeNode Is Nothing Then
                ManagedTree.TurnIBarOff()
                If Not mvarHighlightedNode Is Nothing Then ResetPreviousSelectedNode()
                e.Effect = DragDropEffects.None
                ManagedTree.EndUpdate()
                Exit Sub
            End If
            Dim rectTarget As Rectangle = tnTargetTreeNode.Bounds
            ' Cleared on every DragOver, so an insert decision from an earlier cursor position
            ' cannot reach the drop.
            DragDropMoveToParentTreeNode = Nothing
            DragDropMoveRelativePosition = VeltaLiaNodeMovePosition.None
            ' A node without a parent accepts only drop-into, since there is no parent to insert
            ' beside.
            If Not tnTargetTreeNode.Parent Is Nothing Then
                'Check to see if it's at the top or bottom of this node.  If so, highlight accordingly.
                DragDropMoveRelativePosition = VeltaLiaNodeMovePosition.None
                Dim ptToCheck As New Point
                If System.Math.Abs(rectTarget.Y - ptMouse.Y) <= INT_IBAR_THRESHOLD_PIXELS Then
                    DragDropMoveRelativePosition = VeltaLiaNodeMovePosition.Above
                    ' One item height above or below the cursor is where the neighbouring node
                    ' sits, which is used to size the I-bar.
                    ptToCheck = New Point(ptMouse.X, ptMouse.Y - ManagedTree.ItemHeight)
                ElseIf System.Math.Abs(rectTarget.Y + rectTarget.Height - ptMouse.Y) <= INT_IBAR_THRESHOLD_PIXELS Then
                    DragDropMoveRelativePosition = VeltaLiaNodeMovePosition.Below
                    ptToCheck = New Point(ptMouse.X, ptMouse.Y + ManagedTree.ItemHeight)
                End If
                If DragDropMoveRelativePosition <> VeltaLiaNodeMovePosition.None Then
                    ' When inserting, the target's parent receives the data, so the parent must
                    ' accept it.
                    If Not tnTargetTreeNode.Parent.CanPaste(e.Data) Then
                        ManagedTree.TurnIBarOff()
                        If Not mvarHighlightedNode Is Nothing Then ResetPreviousSelectedNode()
                        e.Effect = DragDropEffects.None
                        ManagedTree.EndUpdate()
                        Exit Sub
                    End If
                    DragDropMoveToParentTreeNode = tnTargetTreeNode.Parent
                    DragDropMoveRelativeToTreeNode = tnTargetTreeNode
                    Dim tnNextTreeNode As VeltaLiaTreeNode = ManagedTree.GetNodeAt(ptToCheck)
                    Dim rectNewTarget As Rectangle = rectTarget
                    ' The bar starts 25 pixels left of the node and ends 4 pixels past its right
                    ' edge. For bounds X=60 and Width=80 it spans 35 to 169.
                    rectNewTarget.X -= 25
                    rectNewTarget.Width += 29
                    If DragDropMoveRelativePosition = VeltaLiaNodeMovePosition.Below Then
                        rectNewTarget.Y += rectNewTarget.Height
                    End If
                    ' If the neighbour is a wider sibling, the bar is widened to cover it as well.
                    If Not tnNextTreeNode Is Nothing AndAlso tnNextTreeNode.Parent Is tnTargetTreeNode.Parent Then
                        Dim rectNextTreeNode As Rectangle = tnNextTreeNode.Bounds
                        If rectNextTreeNode.Width > rectTarget.Width Then rectNewTarget.Width += tnNextTreeNode.Bounds.Width - rectTarget.Width
                    End If
                    ManagedTree.TurnIBarOn(rectNewTarget)
                    e.Effect = DragDropEffects.All
                    ResetPreviousSelectedNode()
                    ManagedTree.EndUpdate()
                    Exit Sub
                End If
            End If
            ' The middle zone drops into the target node itself, which must accept the data.
            ManagedTree.TurnIBarOff()
            If Not tnTargetTreeNode.CanPaste(e.Data) Then
                ManagedTree.TurnIBarOff()
                If Not mvarHighlightedNode Is Nothing Then ResetPreviousSelectedNode()
                e.Effect = DragDropEffects.None
                ManagedTree.EndUpdate()
                Exit Sub
            End If
            e.Effect = DragDropEffects.All
            ResetPreviousSelectedNode()
            mvarHighlightedNode = tnTargetTreeNode
            HighlightSelectedNode()
            ManagedTree.EndUpdate()
        End Sub

        ''' <summary>
        ''' Recolours only when both colours differ, so repeated DragOver events over the same node
        ''' do not reassign them.
        ''' </summary>
        Protected Sub HighlightSelectedNode()
            If mvarHighlightedNode Is Nothing Then Exit Sub
            If mvarHighlightedNode.BackColor <> SystemColors.Highlight AndAlso mvarHighlightedNode.ForeColor <> Color.White Then
                mvarHighlightedNode.BackColor = SystemColors.Highlight
                mvarHighlightedNode.ForeColor = Color.White
            End If
        End Sub

        ''' <summary>
        ''' Restores white and black rather than the tree's own colours.
        ''' </summary>
        Protected Sub ResetPreviousSelectedNode()
            If mvarHighlightedNode Is Nothing Then Exit Sub
            If mvarHighlightedNode.BackColor <> Color.White AndAlso mvarHighlightedNode.ForeColor <> Color.Black Then
                mvarHighlightedNode.BackColor = Color.White
                mvarHighlightedNode.ForeColor = Color.Black
            End If
        End Sub

        ''' <summary>
        ''' Leaving the tree removes both the I-bar and the highlight, and forgets the highlighted
        ''' node.
        ''' </summary>
        Public Overridable Sub tvManagedTree_DragLeave(sender As Object, e As System.EventArgs) Handles mvarManagedTree.DragLeave
            ManagedTree.TurnIBarOff()
            ResetPreviousSelectedNode()
            mvarHighlightedNode = Nothing
        End Sub

        Public Overridable Sub tvManagedTree_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles mvarManagedTree.DragEnter
            ManagedTree.TurnIBarOff()
        End Sub

        ''' <summary>
        ''' Nothing is dropped when the effect is None, which is what DragOver sets when the cursor
        ''' is over empty space or a target refuses the data.
        ''' </summary>
        Public Overridable Sub tvManagedTree_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles mvarManagedTree.DragDrop
            If Not e.Effect = DragDropEffects.None Then
                Dim dataObjectType As VeltaLiaDataObjectType = VeltaLiaClipboard.GetDataObjectType(e.Data)
                Select Case dataObjectType
                    Case VeltaLiaDataObjectType.Text, VeltaLiaDataObjectType.FileDrop, VeltaLiaDataObjectType.FileDropWithFolders,
                        VeltaLiaDataObjectType.OutlookEmailAttachment, VeltaLiaDataObjectType.OutlookAttachments,
                        VeltaLiaDataObjectType.SwChartCreateFile
                        Dim tnTargetTreeNode As VeltaLiaTreeNode = ManagedTree.GetNodeAt(ManagedTree.PointToClient(New Point(e.X, e.Y)))

                        Cursor.Current = Cursors.WaitCursor
                        ' Lets the wait cursor and the tree repaint before a possibly long import.
                        System.Windows.Forms.Application.DoEvents()
                        Dim strError As String = tnTargetTreeNode.DataNode.AddItemsFromClipboardDataObject(e.Data, VeltaLiaClipboard.Action)
                        Cursor.Current = Cursors.Arrow
                        ResetPreviousSelectedNode()
                        mvarHighlightedNode = Nothing
                        If Not strError = String.Empty Then
                            VeltaLiaMessageBox.ShowError("Error adding file: " & strError)
                            Exit Sub
                        End If
                    Case VeltaLiaDataObjectType.TreeNode, VeltaLiaDataObjectType.TreeNodeFromOtherStudio, VeltaLiaDataObjectType.StencilMaster
                        HandleTreeNodeDragDrop(e, dataObjectType)
                End Select
            End If
        End Sub

        ''' <summary>
        ''' If DragOver ended in an insert zone, the drop goes into the stored parent at the stored
        ''' position relative to the neighbour. Otherwise it goes into the node under the cursor. On
        ''' success the target is expanded so the dropped item is visible.
        ''' </summary>
        Protected Overridable Sub HandleTreeNodeDragDrop(ByVal e As System.Windows.Forms.DragEventArgs,
                         ByVal dataObjectType As VeltaLiaDataObjectType)

            Dim strError As String = String.Empty
            ManagedTree.TurnIBarOff()

            Dim tnTargetTreeNode As VeltaLiaTreeNode = ManagedTree.GetNodeAt(ManagedTree.PointToClient(New Point(e.X, e.Y)))
            Dim intRelativePosition As VeltaLiaNodeMovePosition = VeltaLiaNodeMovePosition.None
            Dim qtnMoveRelativeTo As VeltaLiaGraphNode = Nothing
            If Not DragDropMoveToParentTreeNode Is Nothing Then
                tnTargetTreeNode = DragDropMoveToParentTreeNode
                intRelativePosition = Me.DragDropMoveRelativePosition
                qtnMoveRelativeTo = DragDropMoveRelativeToTreeNode.DataNode
            End If
            Select Case dataObjectType
                Case VeltaLiaDataObjectType.TreeNode
                    strError = tnTargetTreeNode.PasteTreeNode(True, intRelativePosition, qtnMoveRelativeTo)
                    If strError = String.Empty Then ManagedTree.SelectedNode = tnTargetTreeNode
                Case VeltaLiaDataObjectType.TreeNodeFromOtherStudio
                    strError = tnTargetTreeNode.PasteTreeNodeFromOtherStudio(True, intRelativePosition, qtnMoveRelativeTo)
                    If strError = String.Empty Then ManagedTree.SelectedNode = tnTargetTreeNode
                Case VeltaLiaDataObjectType.StencilMaster
                    Dim master As VeltaLiaStencilMaster = VeltaLiaClipboard.CurrentObject
                    strError = CreateNewNode(tnTargetTreeNode, master, intRelativePosition, qtnMoveRelativeTo)
            End Select
            If strError = String.Empty Then tnTargetTreeNode.Expand()
            ResetPreviousSelectedNode()
            If Not strError = String.Empty Then
                VeltaLiaMessageBox.ShowError(strError)
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' Exit Function returns the default False when nothing is selected.
        ''' </summary>
        Public Function CanCopy() As Boolean Implements IVeltaLiaMenuContext.CanCopy
            If ManagedTree.SelectedNode Is Nothing Then Exit Function
            Return ManagedTree.VeltaLiaSelectedNode.CanCopy
        End Function

        ''' <summary>
        ''' Read-only projects block cut, paste and delete, but copy stays allowed.
        ''' </summary>
        Public Function CanCut() As Boolean Implements IVeltaLiaMenuContext.CanCut
            If ManagedTree.SelectedNode Is Nothing Then Exit Function
            If ManagedTree.VeltaLiaSelectedNode.DataNode.ParentProject.IsReadOnly Then Exit Function
            Return ManagedTree.VeltaLiaSelectedNode.CanCut
        End Function

        Public Function CanPaste() As Boolean Implements IVeltaLiaMenuContext.CanPaste
            If ManagedTree.SelectedNode Is Nothing Then Exit Function
            If ManagedTree.VeltaLiaSelectedNode.DataNode.ParentProject.IsReadOnly Then Exit Function
            Return ManagedTree.VeltaLiaSelectedNode.CanPaste
        End Function

        Public Function CanDelete() As Boolean Implements IVeltaLiaMenuContext.CanDelete
            If ManagedTree.SelectedNode Is Nothing Then Exit Function
            If ManagedTree.VeltaLiaSelectedNode.DataNode.ParentProject.IsReadOnly Then Exit Function
            Return ManagedTree.VeltaLiaSelectedNode.CanDelete
        End Function

        Public Function PerformCopy() As String Implements IVeltaLiaMenuContext.PerformCopy
            If Not ManagedTree.SelectedNode Is Nothing Then
                ManagedTree.VeltaLiaSelectedNode.PerformCopy()
            End If
            Return String.Empty
        End Function

        Public Function PerformCut() As String Implements IVeltaLiaMenuContext.PerformCut
            If Not ManagedTree.SelectedNode Is Nothing Then
                ManagedTree.VeltaLiaSelectedNode.PerformCut()
            End If
            Return String.Empty
        End Function

        Public Function PerformPaste() As String Implements IVeltaLiaMenuContext.PerformPaste
            Dim strPasteError As String = String.Empty
            If Not ManagedTree.SelectedNode Is Nothing Then
                ManagedTree.VeltaLiaSelectedNode.PerformPaste(Clipboard.GetDataObject(), strPasteError, True)
                If Not strPasteError = String.Empty Then
                    Return strPasteError
                End If
            End If
            Return strPasteError
        End Function

        Public Function PerformDelete() As String Implements IVeltaLiaMenuContext.PerformDelete
            ' Nothing happens unless a node is selected and the user confirms. A root node has no
            ' parent and is never deleted here.
            If ManagedTree.SelectedNode Is Nothing Then Return String.Empty
            If MsgBox("Are you sure you want to delete this item?", MsgBoxStyle.OkCancel, "Confirm Delete") = MsgBoxResult.Ok Then
                'Remove the .Parent's DataNode from this node.
                Dim tnParentNode As VeltaLiaTreeNode = ManagedTree.SelectedNode.Parent
                If Not tnParentNode Is Nothing Then
                    Dim qtnDeleteMe As VeltaLiaGraphNode = ManagedTree.VeltaLiaSelectedNode.DataNode
                    RemoveNodeFromTree(ManagedTree.VeltaLiaSelectedNode)
                    tnParentNode.DataNode.RemoveChildNode(qtnDeleteMe)
                    qtnDeleteMe.RecycleNode()
                    tnParentNode.DataNode.Refresh()
                End If
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Keeps reopening the selection dialog until the user cancels, deleting the chosen
        ''' children after each OK. The dialog lists children of mvarCurrentNode, while deletion
        ''' goes through the selected tree node. A right-click or the Apps key makes these the same
        ''' node.
        ''' </summary>
        Public Function PerformDeleteChildItems(strTitleBarText As String) As String
            'The Select Child Form returns WITHOUT asking if you want to delete them first...
            Dim intTopItem As Integer = 0
            Do
                Dim frmSelectChildItemsForm As New VeltaLiaFormSelectChildItems
                frmSelectChildItemsForm.Initialize(mvarCurrentNode, intTopItem, "Delete Child Items",
                                                   "Select the Items to Delete", "Delete Selected Items", "delete")
                frmSelectChildItemsForm.Text = strTitleBarText
                If frmSelectChildItemsForm.ShowDialog = DialogResult.Cancel Then
                    frmSelectChildItemsForm.Close()
                    Return String.Empty
                Else
                    ' The top visible row is remembered, so the reopened list keeps its scroll
                    ' position.
                    intTopItem = frmSelectChildItemsForm.TopItem.Index
                End If
                Dim stntParentNode As VeltaLiaTreeNode = ManagedTree.VeltaLiaSelectedNode
                For Each lviItem As ListViewItem In frmSelectChildItemsForm.lvItems.SelectedItems
                    ' Each list item's Tag must hold the VeltaLiaTreeNode it stands for.
                    Dim stntChildToDelete As VeltaLiaTreeNode = lviItem.Tag
                    Dim qtnDeleteMe As VeltaLiaGraphNode = stntChildToDelete.DataNode
                    Me.RemoveNodeFromTree(stntChildToDelete)
                    stntParentNode.DataNode.RemoveChildNode(qtnDeleteMe)
                    qtnDeleteMe.RecycleNode()
                Next
                ' One refresh after the whole batch, not one per deleted child.
                stntParentNode.DataNode.Refresh()
            Loop
            Return String.Empty
        End Function

        Private Sub mvarManagedTree_Leave(sender As Object, e As System.EventArgs) Handles mvarManagedTree.Leave
        End Sub

        ''' <summary>
        ''' In this class it changes nothing and returns String.Empty. Its callers invoke it while
        ''' the node is still attached to its parent, so an override sees the node in place.
        ''' </summary>
        Protected Overridable Function RemoveNodeFromTree(tnRemoved As VeltaLiaTreeNode) As String
            Return String.Empty
        End Function

        ''' <summary>
        ''' Collects, depth-first, the QTNID of each expanded node into one shared list. It starts
        ''' from the first root, which must exist. Children of collapsed nodes are still visited, so
        ''' an expanded node under a collapsed parent is included.
        ''' </summary>
        Public Function GetExpandedQtnidList(Optional listQtnid As List(Of Integer) = Nothing,
                                             Optional tn As VeltaLiaTreeNode = Nothing) As List(Of Integer)
            If tn Is Nothing Then tn = ManagedTree.Nodes(0)
            If listQtnid Is Nothing Then listQtnid = New List(Of Integer)
            If tn.IsExpanded Then
                listQtnid.Add(tn.DataNode.QTNID.Value)
            End If
            For Each tnChild As VeltaLiaTreeNode In tn.Nodes
                GetExpandedQtnidList(listQtnid, tnChild)
            Next
            Return listQtnid
        End Function

        ''' <summary>
        ''' Right-button double-clicks are ignored, and a click over empty space does nothing.
        ''' </summary>
        Private Sub mvarManagedTree_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mvarManagedTree.MouseDoubleClick
            If e.Button = MouseButtons.Right Then Exit Sub
            Dim tnTreeNode As VeltaLiaTreeNode = ManagedTree.GetNodeAt(e.Location)
            If tnTreeNode Is Nothing Then Exit Sub
            tnTreeNode.DataNode.OnDoubleClick()
        End Sub


    End Class
End Namespace
