' Handles closing the current project and arranging the Studio form's side panels, estimating
' toolbar and network status line. CloseProject runs a fixed sequence: it saves the active tab
' page, settles network, check-in and upload choices, and lets ProjectClosing listeners cancel. It
' then stores expanded tree node IDs and panel-hidden flags in the project's INI data, clears the
' project and raises ProjectClosed. TogglePanels rebuilds the content panel from the
' boolToolboxHidden, boolProjectHidden and boolNetworkHidden flags, which the close buttons,
' toolbar buttons and view toggles set before calling it. The estimating handlers act on
' TabManager.CurrentNode, and the status line is built from VeltaLiaGlobals.Current.
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Device
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.Base
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types
Imports Aldenor.Qt

Imports System.Windows.Forms
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Stencils

Partial Public Class frmStudio
    Inherits System.Windows.Forms.Form
    Implements IVeltaLiaStudioForm

    ''' <summary>
    ''' Runs when the project reloads. It subscribes ProjectName_Changed to the root project's Name
    ''' value, then reloads the form through LoadProject, with the hourglass shown throughout. The
    ''' subscription is paired with the RemoveHandler in CloseProject.
    ''' </summary>
    Private Sub Project_Reloaded(sender As Object, e As EventArgs)
        If Project Is Nothing Then Exit Sub
        Call SwForm.HourglassOn(Me)

        Dim projectName As VeltaLiaDxString = Nothing
        If Project IsNot Nothing AndAlso Project.ProjectGraph IsNot Nothing AndAlso Project.ProjectGraph.RootProject IsNot Nothing Then
            projectName = Project.ProjectGraph.RootProject.Name
            AddHandler projectName.ValueChanged, AddressOf ProjectName_Changed
        End If
        Call LoadProject()

        Call SwForm.HourglassOff(Me)
    End Sub

    ''' <summary>
    ''' Returns True when there is no project or the close finishes. Returns False when the project
    ''' is already busy, the active page fails to save, a dialog is cancelled, the upload reports an
    ''' error or a ProjectClosing listener cancels. Passing True skips the local-project
    ''' confirmation and turns the disconnected-network question into a plain notice.
    ''' </summary>
    Public Function CloseProject(Optional boolDontPromptForConfirmClose As Boolean = False) As Boolean _
        Implements IVeltaLiaStudioForm.CloseProject
        Dim strError As String = String.Empty


        If Project Is Nothing Then Return True
        ' The busy flag blocks a second close while this one runs. The dialog cancel paths, the
        ' upload failure and a listener's cancel below clear it again before returning False.
        If Project.ProjectIsBusy Then Return False
        Project.ProjectIsBusy = True

        ' Saving the active tab page comes first, so a failed save stops the close before any
        ' dialog is shown or any state is torn down.
        If Not TabManager.SaveActivePage Then
            Project.ProjectIsBusy = False
            Return False
        End If

        ' WorkConnected is refreshed from the current network state before the locale checks
        ' below; the reconnect prompt may update it again.
        Project.WorkConnected = VeltaLiaGlobals.Current.NetworkAvailable(False)

        If Project.ProjectLocale = VeltaLiaProjectLocale.Network Then
            If VeltaLiaGlobals.Current.NetworkAvailable(False) = False Then
                If VeltaLiaMessageBox.ShowConfirmMessage("You are currently disconnected from the network." _
                                + ControlChars.NewLine _
                                + "Would you like to attempt to reconnect?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    ' The result of the reconnect attempt becomes the new WorkConnected value, and
                    ' the user is told whether it succeeded; the close continues either way.
                    Project.WorkConnected = VeltaLiaGlobals.Current.NetworkAvailable(True)
                    If Project IsNot Nothing Then
                        VeltaLiaMessageBox.ShowMessage("Reconnection " & If(Project.WorkConnected, "succeeded.", "failed."))
                    Else
                        Call VeltaLiaMessageBox.ShowMessage("Reconnection failed - Project is nothing.")
                        Return True
                    End If
                End If
            End If
        End If

        If Project.ProjectLocale = VeltaLiaProjectLocale.Local Then
            ' Local projects only need a plain confirmation, which the optional argument can
            ' suppress.
            If boolDontPromptForConfirmClose = False Then
                If VeltaLiaMessageBox.ShowConfirmMessage("Do you want to close the current project?", MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
                    Project.ProjectIsBusy = False
                    Return False
                End If
            End If
        Else
            ' A network project that is still disconnected cannot be checked in or uploaded, so
            ' the user is only warned. An extra note is added when the project is checked out to
            ' the current user.
            If VeltaLiaGlobals.Current.NetworkAvailable(False) = False Then
                Dim strMessage As String = "You are not currently connected to the network."
                strMessage += ControlChars.NewLine + ControlChars.NewLine + "You will want to make sure to upload your changes the next time you are connected."
                If Project.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutMe Then
                    strMessage += ControlChars.NewLine + ControlChars.NewLine + "You also have the project checked out.  The project will remain checked out by you until you are connected to the network and choose to check it in."
                End If
                ' With the form hidden or prompting suppressed, the warning is informational and
                ' the close proceeds; otherwise it becomes an OK/Cancel question.
                If Me.Visible = False OrElse boolDontPromptForConfirmClose = True Then
                    VeltaLiaMessageBox.ShowMessage(strMessage)
                Else
                    strMessage += ControlChars.NewLine + ControlChars.NewLine + "Do you want to close the current project?"
                    If VeltaLiaMessageBox.ShowConfirmMessage(strMessage, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
                        Project.ProjectIsBusy = False
                        Return False
                    End If
                End If
            Else
                ' For a connected network project, the options dialog decides whether to check in
                ' and whether to upload. Check-in runs only when the project is checked out to the
                ' current user, and it runs before the upload.
                Dim fm As New frmCloseProjectOptions
                Call fm.Initialize(Project)
                If fm.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                    Project.ProjectIsBusy = False
                    Return False
                End If
                If fm.optCheckInYes.Checked Then
                    If Project IsNot Nothing Then
                        If Project.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutMe Then
                            Call SwForm.HourglassOn(Me)
                            Call Project.CheckInProject()
                            Call SwForm.HourglassOff(Me)
                        End If
                    End If
                End If


                If fm.optUploadYes.Checked Then
                    ' UploadChangesToServer reports failure through its returned text. An empty
                    ' string means success; anything else aborts the close and shows the error.
                    strError = VeltaLiaProjectManager.UploadChangesToServer(Project)
                    If strError <> String.Empty Then
                        If Project IsNot Nothing Then
                            Project.ProjectIsBusy = False
                        End If
                        VeltaLiaMessageBox.ShowError("Unable to upload changes to server: " + strError)
                        Return False
                    End If
                End If
            End If
        End If

        ' Listeners get one chance to veto by setting Cancel. Nothing has been cleared yet, so a
        ' veto leaves the project fully open.
        Dim feaClosing As New FormClosingEventArgs(CloseReason.FormOwnerClosing, False)
        RaiseEvent ProjectClosing(Me, feaClosing)
        If feaClosing.Cancel Then
            Project.ProjectIsBusy = False
            Return False
        End If

        ' From here on the close is committed and no path returns False.
        If TabManager IsNot Nothing Then TabManager.Clear()
        If TreeHistoryManager IsNot Nothing Then TreeHistoryManager.Clear()

        ' Any exception from hiding the estimating strip is swallowed so the remaining teardown
        ' still runs.
        Try
            tspEstimating.Visible = False
        Catch ex As Exception

        End Try

        Dim strExpandedIds As String

        ' Expanded node IDs of both trees are written under the Studio Form section before the
        ' trees are closed, since GetExpandedTreeNodeIds reads the live tree nodes.
        If Project IsNot Nothing Then
            strExpandedIds = GetExpandedTreeNodeIds(mvarProjectViewManager.ManagedTree)
            Project.WriteIniEntry("Studio Form", "ProjectTree", strExpandedIds)
            strExpandedIds = GetExpandedTreeNodeIds(mvarNetworkViewManager.ManagedTree)
            Project.WriteIniEntry("Studio Form", "NetworkTree", strExpandedIds)

            Dim projectName As VeltaLiaDxString = Nothing
            If Project.ProjectGraph.RootProject IsNot Nothing Then
                projectName = Project.ProjectGraph.RootProject.Name
                ' The name handler added in Project_Reloaded is removed before the project itself
                ' is closed.
                RemoveHandler projectName.ValueChanged, AddressOf ProjectName_Changed
                Call Project.CloseProject(True)
            End If
        End If
        Call SetTitleBarText()



        If mvarNetworkViewManager IsNot Nothing Then mvarNetworkViewManager.CloseTree()
        If mvarProjectViewManager IsNot Nothing Then mvarProjectViewManager.CloseTree()

        ' The hidden flags of the two tree views are stored per project, in its INI file under
        ' Settings.
        If Project IsNot Nothing AndAlso Project.IniFile IsNot Nothing Then
            Project.IniFile.WriteEntry("Settings", "SystemHidden", boolProjectHidden.ToString)
            Project.IniFile.WriteEntry("Settings", "NetworkHidden", boolNetworkHidden.ToString)
        End If

        ' Both the form's reference and the global current project are cleared before
        ' ProjectClosed is raised, so listeners see no current project.
        Project = Nothing
        VeltaLiaGlobals.Current.CurrentProject = Nothing

        DisableMenuItems()


        RaiseEvent ProjectClosed(Me, New FormClosedEventArgs(CloseReason.FormOwnerClosing))


        ' With no project open, every side panel, splitter and the view strip are hidden, leaving
        ' room for the news feed window.
        tsView.Visible = False
        pnlPropertyTabs.Visible = False
        Splitter3.Visible = False
        pnlNetworkView.Visible = False
        Splitter2.Visible = False
        pnlProjectView.Visible = False
        Splitter1.Visible = False
        pnlToolbox.Visible = False

        ShowNewsFeedWindow()

        Return True
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of the data node IDs of expanded tree nodes, walking
    ''' depth-first from the first root node. A collapsed node ends its branch, even if its
    ''' descendants are expanded. For example, root 5 expanded, child 7 expanded with expanded
    ''' grandchild 9, and child 8 collapsed gives "5,7,9". An empty tree or a collapsed root gives
    ''' an empty string.
    ''' </summary>
    Private Function GetExpandedTreeNodeIds(tv As VeltaLiaTreeView) As String
        Dim strBuilder As New Text.StringBuilder
        Dim qtTreeNode As VeltaLiaTreeNode
        If tv.Nodes.Count <= 0 Then Return String.Empty

        qtTreeNode = tv.Nodes(0)
        If qtTreeNode.IsExpanded Then
            strBuilder.Append(qtTreeNode.DataNode.QTNID.Value)
            Call GetChildExpandedTreeNodeIds(qtTreeNode, strBuilder)
        End If

        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Appends each expanded child's ID with a leading comma and recurses into it. The caller has
    ''' already written the first ID, so the list never starts with a comma.
    ''' </summary>
    Private Sub GetChildExpandedTreeNodeIds(qtTreeNode As VeltaLiaTreeNode, strBuilder As Text.StringBuilder)
        Dim qtChildTreeNode As VeltaLiaTreeNode
        For Each qtChildTreeNode In qtTreeNode.Nodes
            If qtChildTreeNode.IsExpanded Then
                strBuilder.Append("," & qtChildTreeNode.DataNode.QTNID.Value)
                Call GetChildExpandedTreeNodeIds(qtChildTreeNode, strBuilder)
            End If
        Next
    End Sub

    Private Sub tsmiCut_Click(sender As Object, e As EventArgs) Handles mnuEditCut.Click
    End Sub

    Private Sub tsbCut_Click(sender As Object, e As EventArgs) Handles tsbCut.Click
    End Sub
    Private Sub PerformCut()
    End Sub

    Private Sub tsmiCopy_Click(sender As Object, e As EventArgs) Handles mnuEditCopy.Click
    End Sub


    Private Sub tsbCopy_Click(sender As Object, e As EventArgs) Handles tsbCopy.Click
    End Sub
    Private Sub PerformCopy()
    End Sub


    Private Sub tsmiPaste_Click(sender As Object, e As EventArgs) Handles mnuEditPaste.Click
    End Sub

    Private Sub tsbPaste_Click(sender As Object, e As EventArgs) Handles tsbPaste.Click
    End Sub

    ''' <summary>
    ''' The toolbox close button and the toolbox toolbar button only set the hidden flag;
    ''' TogglePanels applies it.
    ''' </summary>
    Private Sub btnToolboxClose_Click(sender As Object, e As EventArgs) Handles pnlToolbox.CloseClick
        boolToolboxHidden = True
        TogglePanels()
    End Sub
    Private Sub tsbToggleToolbox_Click(sender As Object, e As EventArgs) Handles tsbToggleToolbox.Click
        boolToolboxHidden = False
        TogglePanels()
    End Sub
    ''' <summary>
    ''' Rebuilds the left-to-right layout of the content panel from the three hidden flags. Drawing
    ''' and layout are suspended so the intermediate states are not painted, and the Finally block
    ''' resumes both even when an exception is swallowed.
    ''' </summary>
    Private Sub TogglePanels()
        Call SwForm.SuspendDrawing(ToolStripContainer)
        ToolStripContainer.SuspendLayout()

        Try

            ' With no project the form is treated as read-only, so the toolbox and its toggle
            ' button both stay hidden.
            Dim boolReadOnly As Boolean = True
            If Project IsNot Nothing Then boolReadOnly = Project.IsReadOnly
            ' The toolbox is shown only when it is not hidden and the project is writable. Its
            ' toggle button appears only when the user has hidden it on a writable project. The
            ' view strip is visible when any of the three toggle buttons is.
            Dim boolToolboxOff As Boolean = boolToolboxHidden OrElse boolReadOnly
            Dim boolToolboxOn As Boolean = boolToolboxHidden AndAlso Not boolReadOnly
            tsbToggleToolbox.Visible = boolToolboxOn
            tsbToggleNetworkView.Visible = boolNetworkHidden
            tsbToggleProjectView.Visible = boolProjectHidden
            tsView.Visible = If(boolToolboxOn OrElse boolNetworkHidden, True, boolProjectHidden)

            ' Current widths are kept so panels reappear at their previous size. A width under 25
            ' is treated as collapsed and replaced by a default: 150 for the toolbox and 200 for
            ' each tree view.
            Dim projectWidth As Integer = pnlToolbox.Width
            If projectWidth < 25 Then projectWidth = 150

            Dim systemWidth As Integer = pnlProjectView.Width
            If systemWidth < 25 Then systemWidth = 200

            Dim networkWidth As Integer = pnlNetworkView.Width
            If networkWidth < 25 Then networkWidth = 200

            Dim tabPagesWidth As Integer = pnlPropertyTabs.Width

            ' Every panel is hidden and undocked first so that Left and Width can be set freely
            ' before each one is docked again.
            pnlToolbox.Visible = False
            Splitter1.Visible = False
            pnlProjectView.Visible = False
            Splitter2.Visible = False
            pnlNetworkView.Visible = False
            Splitter3.Visible = False
            pnlPropertyTabs.Visible = False

            pnlToolbox.Dock = DockStyle.None
            pnlProjectView.Dock = DockStyle.None
            pnlNetworkView.Dock = DockStyle.None

            With ToolStripContainer.ContentPanel.Controls
                ' WinForms docks controls from the back of the z-order forward. Bringing each
                ' panel and splitter to front as it is added therefore places it to the right of
                ' those added before it, and intLeft tracks the same running position.
                .Clear()

                Dim intLeft As Integer = 0
                If boolToolboxOff = False Then
                    .Add(pnlToolbox)
                    pnlToolbox.Visible = True
                    pnlToolbox.BringToFront()
                    pnlToolbox.Left = intLeft
                    pnlToolbox.Width = projectWidth
                    pnlToolbox.Dock = DockStyle.Left

                    intLeft += pnlToolbox.Width
                    .Add(Splitter1)
                    Splitter1.Left = intLeft
                    Splitter1.Visible = True
                    Splitter1.BringToFront()

                    intLeft += Splitter1.Width
                End If

                If boolProjectHidden = False Then
                    .Add(pnlProjectView)
                    pnlProjectView.Visible = True
                    pnlProjectView.BringToFront()
                    pnlProjectView.Left = intLeft
                    pnlProjectView.Width = systemWidth
                    pnlProjectView.Dock = DockStyle.Left

                    intLeft += pnlProjectView.Width
                    .Add(Splitter2)
                    Splitter2.Left = intLeft
                    Splitter2.Visible = True
                    Splitter2.BringToFront()

                    intLeft += Splitter2.Width
                End If

                If boolNetworkHidden = False Then
                    .Add(pnlNetworkView)
                    pnlNetworkView.Visible = True
                    pnlNetworkView.BringToFront()
                    pnlNetworkView.Left = intLeft
                    pnlNetworkView.Width = networkWidth
                    pnlNetworkView.Dock = DockStyle.Left

                    intLeft += pnlNetworkView.Width
                    .Add(Splitter3)
                    Splitter3.Left = intLeft
                    Splitter3.Visible = True
                    Splitter3.BringToFront()

                    intLeft += Splitter3.Width
                End If

                ' The property tabs are always added, last and frontmost, with Fill docking so
                ' they take whatever width the visible side panels leave.
                pnlPropertyTabs.Dock = DockStyle.None
                .Add(pnlPropertyTabs)
                pnlPropertyTabs.Left = intLeft
                pnlPropertyTabs.Visible = True
                pnlPropertyTabs.BringToFront()
                pnlPropertyTabs.Dock = DockStyle.Fill

                ' The separator on the view strip shows only when the toolbox is off and at least
                ' one tree view is hidden.
                tsSeperatorView.Visible = boolToolboxOff AndAlso (boolProjectHidden OrElse boolNetworkHidden)

            End With

            ' Sums the widths of the property tabs and each shown side panel with its splitter, to
            ' check whether the layout fits the content panel.
            Dim totalWidth As Integer = pnlPropertyTabs.Width
            If boolToolboxHidden = False Then totalWidth += (pnlToolbox.Width + Splitter1.Width)
            If boolProjectHidden = False Then totalWidth += (pnlProjectView.Width + Splitter2.Width)
            If boolNetworkHidden = False Then totalWidth += (pnlNetworkView.Width + Splitter3.Width)


            If totalWidth > ToolStripContainer.ContentPanel.Width Then
                ' The count of shares starts at 2, for the property tabs and one view, and adds
                ' one for the toolbox and one when both views are shown. For example, a 700-pixel
                ' panel with everything shown gives 4 shares of 175, with the toolbox capped at
                ' 150. The quotient is converted with rounding, so 702 / 4 = 175.5 becomes 176.
                Dim intCount As Integer = 2
                If boolToolboxHidden = False Then intCount += 1
                If boolProjectHidden = False AndAlso boolNetworkHidden = False Then intCount += 1
                Dim intPanelWidth As Integer = ToolStripContainer.ContentPanel.Width / intCount
                If boolToolboxHidden = False Then pnlToolbox.Width = Math.Min(intPanelWidth, 150)
                If boolProjectHidden = False Then pnlProjectView.Width = intPanelWidth
                If boolNetworkHidden = False Then pnlNetworkView.Width = intPanelWidth
            End If

        Catch ex As Exception

        Finally
            ToolStripContainer.ResumeLayout()
            Call SwForm.ResumeDrawing(ToolStripContainer)
        End Try

    End Sub

    Private Sub btnProjectViewClose_Click(sender As Object, e As EventArgs) Handles pnlProjectView.CloseClick
        Call ToggleProjectViewVisible()
    End Sub

    Private Sub tsbToggleProjectView_Click(sender As Object, e As EventArgs) Handles tsbToggleProjectView.Click
        Call ToggleProjectViewVisible()
    End Sub
    Private Sub btnNetworkClose_Click(sender As Object, e As EventArgs) Handles pnlNetworkView.CloseClick
        Call ToggleNetworkViewVisible()
    End Sub
    Private Sub tsbToggleNetworkView_Click_1(sender As Object, e As EventArgs) Handles tsbToggleNetworkView.Click
        Call ToggleNetworkViewVisible()
    End Sub
    ''' <summary>
    ''' Flips the project view's hidden flag and its menu check. Hiding it always forces the network
    ''' view back on, so these toggles never leave both tree views hidden. Focus moves to the
    ''' network tree once the layout has been rebuilt.
    ''' </summary>
    Public Sub ToggleProjectViewVisible()
        boolProjectHidden = Not (boolProjectHidden)
        mnuViewProjectView.Checked = Not (boolProjectHidden)

        Dim boolSetFocus As Boolean = False
        If boolProjectHidden Then
            boolSetFocus = True
            boolNetworkHidden = False
            mnuViewNetworkView.Checked = True
        End If
        Call TogglePanels()

        If boolSetFocus AndAlso tvNetworkView.Visible Then
            tvNetworkView.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Mirrors ToggleProjectViewVisible: hiding the network view forces the project view on and
    ''' focuses the project tree after TogglePanels.
    ''' </summary>
    Public Sub ToggleNetworkViewVisible()
        boolNetworkHidden = Not (boolNetworkHidden)
        mnuViewNetworkView.Checked = Not (boolNetworkHidden)

        Dim boolSetFocus As Boolean = False
        If boolNetworkHidden Then
            boolSetFocus = True
            boolProjectHidden = False
            mnuViewProjectView.Checked = True
        End If
        Call TogglePanels()

        If boolSetFocus AndAlso tvProjectView.Visible Then
            tvProjectView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The argument can only force the view strip on; when it is False, visibility follows the
    ''' three toggle buttons that TogglePanels sets.
    ''' </summary>
    Private Sub UpdateLeftToolbar(boolVisible As Boolean)
        tsView.Visible = tsbToggleNetworkView.Visible Or tsbToggleProjectView.Visible Or tsbToggleToolbox.Visible Or boolVisible

        'SWN-1290
        'Note - set back to minimal value of 10 if not visible - otherwise it takes up space
        'This happens in Studio when nothing is being edited or shown, like when you first start up a project
        If Me.tsView.Visible = False Then
            Me.tsView.Height = 10
        End If
    End Sub


    ''' <summary>
    ''' Shows the estimating toolbar only when the current tab node is an engineering node with a
    ''' parent estimate, then enables its buttons by node type and editability. When the current
    ''' node yields no graph node, the strip is left as it was. For example, an editable System node
    ''' under an estimate shows the strip with Add Area and Add System disabled and include/exclude
    ''' enabled. An editable Estimate or Service node enables both add buttons.
    ''' </summary>
    Public Sub EnableDisableEstimatingToolbar(sender As Object, e As EventArgs)
        If Project Is Nothing OrElse TabManager.CurrentNode Is Nothing Then
            tspEstimating.Visible = False
        Else
            Dim graphNode As VeltaLiaGraphNode = TabManager.CurrentNode.CastToGraphNode
            If graphNode Is Nothing Then Exit Sub

            If graphNode.IsEngineeringNode = False OrElse graphNode.CastToEngineeringNode.ParentEstimateNode Is Nothing Then
                tspEstimating.Visible = False
            Else
                ' The strip is moved only when it is not already at this fixed position, avoiding
                ' a needless relocation on each call.
                Dim intLeft As Integer = 338
                Dim intTop As Integer = 24
                If tspEstimating.Location.X <> intLeft OrElse tspEstimating.Location.Y <> intTop Then
                    tspEstimating.Location = New Point(intLeft, intTop)
                End If
                tspEstimating.Visible = True


                Dim boolIsReadWrite As Boolean = graphNode.NodeIsReadOnly(True) = False
                Dim boolCanAddNodes As Boolean = (graphNode.NodeType.Value = VeltaLiaGraphNodeType.Estimate OrElse graphNode.NodeType.Value = VeltaLiaGraphNodeType.Service)
                tsbEstimateAddArea.Enabled = boolIsReadWrite AndAlso boolCanAddNodes
                tsbEstimateAddSystem.Enabled = boolIsReadWrite AndAlso boolCanAddNodes
                tspIncludeExcludeInEstimate.Enabled = (graphNode.NodeIsReadOnly(True) = False AndAlso (graphNode.NodeType.Value = VeltaLiaGraphNodeType.Service OrElse graphNode.NodeType.Value = VeltaLiaGraphNodeType.System))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the Summary page of the estimate that owns the current node. If the current node is
    ''' that estimate, the tab switches directly. Otherwise Summary is stored as the estimate's last
    ''' selected page before its tree node is selected, so the value is in place when the selection
    ''' change is handled.
    ''' </summary>
    Private Sub tsbEstimateSummary_Click(sender As Object, e As EventArgs) Handles tsbEstimateSummary.Click
        If TabManager.CurrentNode Is Nothing Then Exit Sub
        Dim graphNode As VeltaLiaGraphNode = TabManager.CurrentNode.CastToGraphNode
        If graphNode.IsEngineeringNode = False Then Exit Sub

        Dim parentEstimateNode As VeltaLiaEstimateNode = graphNode.CastToEngineeringNode.ParentEstimateNode
        ' The estimate must appear in a tree to be selected, so a missing tree node or tree view
        ' ends the click.
        If parentEstimateNode Is Nothing OrElse parentEstimateNode.TreeNode Is Nothing OrElse parentEstimateNode.TreeNode.TreeView Is Nothing Then Exit Sub

        If parentEstimateNode Is graphNode Then
            Call TabManager.SetActiveTabPage("Summary")
        Else
            parentEstimateNode.LastSelectedTabPage = "Summary"
            parentEstimateNode.TreeNode.TreeView.SelectedNode = parentEstimateNode.TreeNode
        End If

    End Sub
    ''' <summary>
    ''' Adds a child node, built from the stencil master named Area, under the current node. A
    ''' non-empty string from CreateNewNode is an error to show.
    ''' </summary>
    Private Sub tsbEstimateAddArea_Click(sender As Object, e As EventArgs) Handles tsbEstimateAddArea.Click
        If TabManager.CurrentNode Is Nothing Then Exit Sub
        Dim graphNode As VeltaLiaGraphNode = TabManager.CurrentNode.CastToGraphNode
        If graphNode.IsEngineeringNode = False Then Exit Sub

        Dim stencilMaster As VeltaLiaStencilMaster = VeltaLiaStencilMasterList.FindStencilMasterByName("Area")
        If stencilMaster Is Nothing Then Exit Sub

        Dim strCreateError As String = graphNode.TreeNode.TreeManager.CreateNewNode(graphNode.TreeNode, stencilMaster, VeltaLiaNodeMovePosition.Child, Nothing)
        If Not strCreateError = String.Empty Then VeltaLiaMessageBox.ShowError(strCreateError)
    End Sub
    ''' <summary>
    ''' Works the same as Add Area, using the stencil master named System.
    ''' </summary>
    Private Sub tsbEstimateAddSystem_Click(sender As Object, e As EventArgs) Handles tsbEstimateAddSystem.Click

        If TabManager.CurrentNode Is Nothing Then Exit Sub
        Dim graphNode As VeltaLiaGraphNode = TabManager.CurrentNode.CastToGraphNode
        If graphNode.IsEngineeringNode = False Then Exit Sub

        Dim stencilMaster As VeltaLiaStencilMaster = VeltaLiaStencilMasterList.FindStencilMasterByName("System")
        If stencilMaster Is Nothing Then Exit Sub

        Dim strCreateError As String = graphNode.TreeNode.TreeManager.CreateNewNode(graphNode.TreeNode, stencilMaster, VeltaLiaNodeMovePosition.Child, Nothing)
        If Not strCreateError = String.Empty Then VeltaLiaMessageBox.ShowError(strCreateError)
    End Sub

    ''' <summary>
    ''' Flips the current engineering node's IsExcluded value; the button is enabled only for
    ''' editable Service and System nodes.
    ''' </summary>
    Private Sub tspIncludeExcludeInEstimate_Click(sender As Object, e As EventArgs) Handles tspIncludeExcludeInEstimate.Click
        If TabManager.CurrentNode Is Nothing Then Exit Sub
        Dim graphNode As VeltaLiaGraphNode = TabManager.CurrentNode.CastToGraphNode
        If graphNode.IsEngineeringNode = False Then Exit Sub

        Dim engineeringNode As VeltaLiaEngineeringNode = graphNode.CastToEngineeringNode
        engineeringNode.IsExcluded.Value = Not (engineeringNode.IsExcluded.Value)

    End Sub

    ''' <summary>
    ''' Builds the status-bar line from global network state. Local-only mode takes precedence over
    ''' availability. The network name, a maximum speed above zero and the current user are appended
    ''' with " | " separators, as in "High Speed Connection | &lt;name&gt; | Max &lt;speed&gt; |
    ''' Current User: &lt;name&gt; (&lt;id&gt;)". The connection button is shown only while the
    ''' network is unavailable.
    ''' </summary>
    Private Sub UpdateNetworkStatusMessage() Implements IVeltaLiaStudioForm.UpdateNetworkStatusMessage
        btnConnection.Visible = Not (VeltaLiaGlobals.Current.NetworkAvailable(False))
        Dim strText As String = String.Empty
        If VeltaLiaGlobals.Current.LocalOnly Then
            strText = "Local Mode (not connected)"
        ElseIf VeltaLiaGlobals.Current.NetworkAvailable(False) = True Then
            Select Case VeltaLiaGlobals.Current.CurrentNetworkQuality
                Case VeltaLiaGlobals.NetworkQuality.LowSpeed
                    strText = "Low Speed Connection"
                Case VeltaLiaGlobals.NetworkQuality.HighSpeed
                    strText = "High Speed Connection"
                Case Else
                    strText = "Connected"
            End Select
        Else
            strText = "Disconnected"
        End If

        If VeltaLiaGlobals.Current.CurrentNetworkName <> String.Empty Then strText &= " | " & VeltaLiaGlobals.Current.CurrentNetworkName
        If VeltaLiaGlobals.Current.CurrentNetworkSpeed > 0 Then strText &= " | Max " & SwString.StrFormatBps(VeltaLiaGlobals.Current.CurrentNetworkSpeed)

        If VeltaLiaGlobals.Current.CurrentUser IsNot Nothing Then
            strText &= " | Current User: " & VeltaLiaGlobals.Current.CurrentUser.FirstAndLastName & " (" & VeltaLiaGlobals.Current.CurrentUser.UserId.Value.ToString & ")"
        Else
            strText &= " | No logged in user"
        End If

        lblNetworkStatus.Text = strText
    End Sub
End Class
