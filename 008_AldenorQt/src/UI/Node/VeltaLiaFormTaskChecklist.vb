' Shows the items under one tree node as rows against task names as check box columns, and writes
' ticks and editor changes back to each item's own tasks. Initialize fills the combo boxes, the
' task editor and the grid options, and restores the saved view settings while refreshes are
' suspended. It then calls LoadChecklist, which rebuilds ItemTable, every grid column and the
' CellTasks array from the current filters. Checklist holds the task column names in order: with
' no task set chosen it is rebuilt from the tasks found on the listed items, and with a set chosen
' it is copied from the set. Cell lookups go from a grid row to its ItemTable row through the
' bound DataRowView, then into CellTasks by the column's offset past StaticColumnCount. The column
' check boxes and both combo boxes also save the view to the project ini file, in a section named
' after the root node's QTNID.
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Tasks
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.cxGraph
Imports Aldenor.Qt.Node.Collections
Imports Aldenor.Types
Imports Aldenor.Types.Enumerations
Imports Aldenor.Qt.Node
Imports System.Text
Imports Aldenor.Qt.UI.Application
Imports Aldenor.IO
Imports Aldenor.Qt.UI.Excel

Namespace UI.Node
''' <summary>
''' Its state lives in mvar fields exposed through properties. ItemTable and CellTasks are built
''' together in LoadChecklist and share row positions, so every task lookup depends on both coming
''' from the same build.
''' </summary>
Public Class VeltaLiaFormTaskChecklist


#Region "Variables"

    ''' <summary>
    ''' Set in Initialize from the root tree node's DataNode. It is used to reach the project graph
    ''' for QTNID lookups and the project's task sets, and its QTNID names the ini section for saved
    ''' settings.
    ''' </summary>
    Private mvarRootDataNode As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode
    ''' <summary>
    ''' Tree node whose descendants fill the grid; LoadChecklist does nothing while it is Nothing.
    ''' </summary>
    Private mvarRootTreeNode As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
    ''' <summary>
    ''' Backing field of ItemTable, the DataTable bound to the grid: eight fixed fields whose names
    ''' start with two underscores, then one Boolean column per Checklist entry.
    ''' </summary>
    Private mvarDeviceTable As DataTable
    Private mvarIsDirty As Boolean = False

    ''' <summary>
    ''' Ordered task names, one per check box column. Each name serves as the grid column name, the
    ''' ItemTable column name and the lookup key for the task on each item. When LoadChecklist
    ''' builds the list from tasks it skips names already present, because a DataTable cannot hold
    ''' two columns of the same name.
    ''' </summary>
    Private mvarChecklist As New List(Of String)
    ''' <summary>
    ''' True while a task set other than the "(None)" placeholder is chosen; then LoadChecklist
    ''' keeps Checklist as filled from the set instead of rebuilding it.
    ''' </summary>
    Private mvarUseTaskSetFilter As Boolean
    ''' <summary>
    ''' Grid row and column that DeleteTask and AddTask act on.
    ''' </summary>
    Private mvarCurrentCellRowIndex As Int32
    Private mvarCurrentCellColumnIndex As Int32
    Private mvarEditingCellRowIndex As Int32
    Private mvarEditingCellColumnIndex As Int32
    ''' <summary>
    ''' While True, LoadChecklist returns at once and SaveSettingsToProjectInfoIni writes nothing.
    ''' Initialize holds it so that setting combo boxes and check boxes, whose handlers rebuild and
    ''' save, does no work until every control is in place.
    ''' </summary>
    Private mvarSuspendRefreshTasklist As Boolean
    ''' <summary>
    ''' Task set chosen in cbxTaskSets while the filter is on; dragging a task column reorders its
    ''' items.
    ''' </summary>
    Private mvarTaskSet As VeltaLiaTaskSet
    ''' <summary>
    ''' Number of leading frozen text columns, so task k of Checklist sits at grid column
    ''' StaticColumnCount + k. LoadChecklist resets it to the real count, which ranges from 1 (Item
    ''' Name only) to 7.
    ''' </summary>
    Private mvarStaticColumnCount As Integer = 3
    ''' <summary>
    ''' Fill for selected task cells. It is created on Load and disposed on FormClosed, so
    ''' CellPainting relies on Load having run.
    ''' </summary>
    Private mbrushHighlight As Brush
    ''' <summary>
    ''' Menu from the latest right-click on a task cell; each new right-click and the form closing
    ''' dispose the previous one.
    ''' </summary>
    Private mvarTaskContextMenu As ContextMenuStrip

#End Region


#Region "Public Methods"


    ''' <summary>
    ''' Must run before the form is used. Running it again, as Refresh does, refills both combo
    ''' boxes, reloads the saved settings and rebuilds the grid.
    ''' </summary>
    Public Sub Initialize(ByVal tnRoot As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode)
        ' The combo and check box changes below fire handlers that rebuild and save. Suspending
        ' refreshes makes those handlers do nothing until setup is done.
        SuspendRefreshTasklist = True

        ' Initialize the Item Types combobox
        VeltaLiaGraphNodeSet.PopulateComboBox(cbxItemTypes)
        ' This fires cbxItemTypes_SelectedIndexChanged, whose rebuild and save both return early
        ' while refreshes are suspended.
        cbxItemTypes.SelectedIndex = 0

        ' Set the root nodes
        RootDataNode = tnRoot.DataNode
        ' Both roots are set before LoadTaskSets, which reads the task sets through RootDataNode's
        ' project.
        RootTreeNode = tnRoot

        ' Load the Task Editor control
        uctTaskEditor.Initialize()

        ' Load Task Sets
        LoadTaskSets()

        ' Clear the grid
        dgvChecklist.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        ' Rows come only from ItemTable. Columns are created by hand in LoadChecklist, since
        ' AutoGenerateColumns is off.
        dgvChecklist.AllowUserToAddRows = False
        dgvChecklist.RowHeadersVisible = False
        dgvChecklist.AutoGenerateColumns = False
        dgvChecklist.Columns.Clear()
        dgvChecklist.RotatedColumnNames.Clear()

        dgvChecklist.AllowUserToDeleteRows = False
        dgvChecklist.AllowUserToOrderColumns = True
        dgvChecklist.AllowUserToResizeRows = False
        ' Cell selection with multi-select lets the header click handlers, the editor and the
        ' right-click menu work on any mix of task cells.
        dgvChecklist.MultiSelect = True
        dgvChecklist.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgvChecklist.AllowUserToResizeColumns = False

        ' Read-only display of the selected task's owner, filled by
        ' ShowTaskPropertiesForSelectedCells.
        txtCurrentTaskParent.Enabled = False

        ' Restores the task set, the item type and the column boxes saved for this root. A saved
        ' task set still takes effect: OnSelectedTaskSetChanged fills Checklist and sets
        ' UseTaskSetFilter before its own LoadChecklist call returns early.
        LoadSettingsFromProjectInfoIni()

        ' Lifted before the single rebuild below, so that rebuild uses all the restored settings.
        SuspendRefreshTasklist = False

        ' Load the checklist
        LoadChecklist()

        ' Copy the icon from the studio form
        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        ' Taking events for when the project is closing so that this form can be closed.
        ' This is important because if we allow the form to be open while the project
        ' is closing, we risk editing nodes after disposal.
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        ' Removing before adding leaves exactly one subscription when Initialize runs again, as it
        ' does on Refresh.
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing

        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed


    End Sub

    ''' <summary>
    ''' Close runs this form's FormClosing handler, which saves the window size, and its FormClosed
    ''' handler, which unhooks both studio events.
    ''' </summary>
    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Has no body; it is hooked and unhooked together with the closing handler.
    ''' </summary>
    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    End Sub

    ''' <summary>
    ''' Returns Nothing when no root is set. LoadChecklist calls it only after its own root check,
    ''' and btnCreateTask iterates its result directly.
    ''' </summary>
    Private Function GetTreeNodeList() As VeltaLiaTreeNodeList

        If Not RootTreeNode Is Nothing Then

            ' Get filtered list of task items.
            Dim tvSetName As VeltaLiaGraphNodeSetName = VeltaLiaGraphNodeSet.GetComboBoxSelectedValue(cbxItemTypes)

            ' Filter to the selected list of nodes.
            Dim listTreeNodes As VeltaLiaTreeNodeList = RootTreeNode.GetDescendentNodes(Not chkShowChildren.Checked, tvSetName)

            ' Append parent node if the root node is eligible.
            If RootDataNode.IsInGraphNodeSet(tvSetName) Then
                ' The first argument passed above is the negation of chkShowChildren. The root is
                ' appended last, so when its node belongs to the chosen set its row follows all
                ' its descendants in ItemTable.
                listTreeNodes.Add(RootTreeNode)
            End If

            Return listTreeNodes
        Else
            Return Nothing
        End If

    End Function

#End Region


#Region "Private Methods"


#Region " Columns "


    ''' <summary>
    ''' Adds a frozen, read-only text column bound by DataPropertyName to one ItemTable field. Its
    ''' Name stays empty, and CellPainting relies on that to tell static columns from task columns,
    ''' whose Name is the task name.
    ''' </summary>
    Private Sub AddStaticColumn(ByVal strHeaderText As String, ByVal strDataPropertyName As String)
        Dim NewColumn As DataGridViewTextBoxColumn
        NewColumn = New DataGridViewTextBoxColumn
        NewColumn.HeaderText = strHeaderText
        NewColumn.Frozen = True
        NewColumn.DataPropertyName = strDataPropertyName
        NewColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomLeft
        NewColumn.ReadOnly = True
        NewColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        dgvChecklist.Columns.Add(NewColumn)
    End Sub


#End Region


#Region " Load Checklist "


    ''' <summary>
    ''' Rebuilds the whole view from the current filters: a new ItemTable, every grid column,
    ''' Checklist when no task set is chosen, and CellTasks, then rebinds the grid. Task references
    ''' held in CellTasks before the call are replaced, so index-based lookups only hold for the
    ''' latest build.
    ''' </summary>
    Private Sub LoadChecklist()

        ' Stop if the root node is undefined
        If RootTreeNode Is Nothing Then
            Exit Sub
        End If

        ' Stop if the refresh is suspended.
        If SuspendRefreshTasklist Then
            Exit Sub
        End If

        ' Suspend the Layout while loading and initializing items.
        dgvChecklist.SuspendLayout()

        ' Populate the list of tree nodes for the data grid view.
        Dim listTreeNodes As VeltaLiaTreeNodeList = GetTreeNodeList()

        ' Set up data table
        ItemTable = New DataTable
        ' Fixed fields. __QTNID is typed Integer because rows are mapped back to graph nodes
        ' through it in CellPainting and GetQtNodeForDataGridViewRow.
        ItemTable.Columns.Add("__Name")
        ItemTable.Columns.Add("__QTNID", GetType(Integer))
        ItemTable.Columns.Add("__Description")
        ItemTable.Columns.Add("__ItemPath")
        ItemTable.Columns.Add("__ItemType")
        ItemTable.Columns.Add("__PartNumber")
        ItemTable.Columns.Add("__LocationInstalled")
        ItemTable.Columns.Add("__LocationServed")

        ' Clear grid
        dgvChecklist.Columns.Clear()

        ' Add the static colums that will always appear in the beginning.
        AddStaticColumn("Item Name", "__Name")
        ' Item Name is always first; the other six follow in this fixed order, each only when its
        ' box is checked. StaticColumnCount is taken after these and before any task column, so it
        ' is 1 plus the number of checked boxes, e.g. 3 with Description and Item Path shown.
        If chkShowColDescription.Checked Then AddStaticColumn("Description", "__Description")
        If chkShowColItemPath.Checked Then AddStaticColumn("Item Path", "__ItemPath")
        If chkShowColItemType.Checked Then AddStaticColumn("Item Type", "__ItemType")
        If chkShowColPartNumber.Checked Then AddStaticColumn("Part Number", "__PartNumber")
        If chkShowColLocationServed.Checked Then AddStaticColumn("Location Served", "__LocationServed")
        If chkShowColLocationInstalled.Checked Then AddStaticColumn("Location Installed", "__LocationInstalled")

        ' Count the number of static columns
        StaticColumnCount = dgvChecklist.Columns.Count

        Dim listTaskNames As List(Of VeltaLiaTaskNode)

        ' If not using task set filter, generate the task list
        If Not UseTaskSetFilter Then

            ' Re-initialize the checklist with every task in the project
            Checklist = New List(Of String)
            ' With a task set chosen this block is skipped, and Checklist is used as filled by
            ' OnSelectedTaskSetChanged or by column reordering. Otherwise names are taken in the
            ' order first met: items in list order, then each item's tasks in order. Example: item
            ' A has Wire and Test, item B has Test and Label, giving Wire, Test, Label.
            For Each tnNext As VeltaLiaTreeNode In listTreeNodes
                Dim qnParent As VeltaLiaGraphNode = tnNext.DataNode
                Dim listTasks As VeltaLiaTaskList = qnParent.GetTaskList()

                For Each tskNext As VeltaLiaTaskNode In listTasks
                    ' Only nodes flagged IsTask count. Names are matched exactly as stored, and a
                    ' task whose status is Deleted adds no column, though the same name on another
                    ' item still can.
                    If tskNext.IsTask.Value Then
                        Dim fDontAdd As Boolean = _
                            Checklist.Contains(tskNext.Description.Value) OrElse _
                            tskNext.TaskStatus.Value = VeltaLiaTaskSynchStatus.Deleted
                        If Not fDontAdd Then
                            Checklist.Add(tskNext.Description.Value)
                        End If
                    End If
                Next
            Next
        End If


        ' Create checklist columns for every task.
        Dim cmsMenu As New ContextMenuStrip
        Dim tsmQuickApply As New ToolStripMenuItem("Apply Task...")

        cmsMenu.Items.Add(tsmQuickApply)

        ' Each name becomes a check box column whose Name, header and DataPropertyName are all the
        ' task name, plus an ItemTable column of the same name. CellPainting finds the table
        ' column through the grid column's Name.
        For Each strColumnName As String In Checklist

            Dim NewColumn As DataGridViewCheckBoxColumn
            NewColumn = New DataGridViewCheckBoxColumn
            NewColumn.HeaderText = strColumnName

            NewColumn.DataPropertyName = strColumnName
            NewColumn.Name = strColumnName
            NewColumn.Width = 10

            dgvChecklist.Columns.Add(NewColumn)
            dgvChecklist.RotatedColumnNames.Add(strColumnName)

            ' Typed Boolean, so a cell holds True, False or DBNull. DBNull marks an item that
            ' lacks the task.
            ItemTable.Columns.Add(strColumnName, GetType(Boolean))
        Next

        ' CellTasks holds the task shown in each grid cell. The first index is the row's position
        ' in ItemTable, which stays the same when the grid is sorted; the second is the task's
        ' position in Checklist, which is the grid column index minus StaticColumnCount. It has
        ' a slot for every listed item, so when items are excluded the trailing rows stay empty.
        ReDim CellTasks(0 To listTreeNodes.Count - 1, 0 To Checklist.Count - 1)

        ItemTable.Rows.Clear()

        ' Counts only rows actually added, so it matches each kept row's position in ItemTable and
        ' is the first CellTasks index for that row.
        Dim intRowIndex As Int32 = 0

        ' Go through each device and add a row for all its tasks
        For Each tn As VeltaLiaTreeNode In listTreeNodes
            Dim qn As VeltaLiaGraphNode = tn.DataNode
            Dim listTasks As VeltaLiaTaskList = qn.GetTaskList

            ' A row is built for every listed item but added only if kept.
            Dim NewRow As DataRow = ItemTable.NewRow
            NewRow("__Name") = qn.Name.Value
            NewRow("__QTNID") = qn.QTNID.Value
            NewRow("__Description") = qn.Description.Value

            NewRow("__ItemType") = qn.NodeTypeFriendly
            ' The path is built relative to RootTreeNode.
            NewRow("__ItemPath") = tn.GetPathByName(RootTreeNode)

            ' Only device nodes fill the three device fields; other items leave them null, which
            ' shows as blank.
            Dim dn As VeltaLiaDeviceNode = qn.CastToDeviceNode

            If Not dn Is Nothing Then
                NewRow("__PartNumber") = dn.PartNumber.Value
                NewRow("__LocationInstalled") = dn.LocationInstalled.Value
                NewRow("__LocationServed") = dn.LocationServed.Value
            End If

            Dim fAddRow As Boolean = False

            Dim intColumnIndex As Int32 = 0
            For Each strTaskDescription In Checklist
                ' Each column's task name is looked up on this item's own task list. A found node
                ' that is not flagged IsTask gets DBNull, like a missing one.
                Dim tskFound As VeltaLiaTaskNode = listTasks.FindByName(strTaskDescription, False)
                If Not tskFound Is Nothing AndAlso tskFound.IsTask.Value Then

                    ' The check box shows IsComplete. The task is stored at this row's table
                    ' position and the name's Checklist position.
                    NewRow(strTaskDescription) = tskFound.IsComplete.Value
                    fAddRow = True

                    CellTasks(intRowIndex, intColumnIndex) = tskFound
                Else
                    NewRow(strTaskDescription) = DBNull.Value
                End If

                intColumnIndex += 1
            Next

            ' The row is dropped only when no column found a task and the exclude box is checked.
            ' In that case no CellTasks slot was filled for it, so the next kept row reuses the
            ' same row index.
            If Not fAddRow AndAlso chkExcludeNoTaskItems.Checked Then
            Else
                ItemTable.Rows.Add(NewRow)
                intRowIndex += 1
            End If
        Next

        ' Bind to Datagridview
        dgvChecklist.DataSource = ItemTable

        ' Resume the layout
        dgvChecklist.ResumeLayout()

    End Sub


#End Region


#End Region


#Region "Properties"


    ''' <summary>
    ''' Every cell-to-task conversion subtracts this value. Changing it without a rebuild shifts
    ''' which Checklist entry each column maps to.
    ''' </summary>
    Public Property StaticColumnCount() As Integer
        Get
            Return mvarStaticColumnCount
        End Get
        Set(ByVal value As Integer)
            mvarStaticColumnCount = value
        End Set
    End Property

    Public Property SuspendRefreshTasklist() As Boolean
        Get
            Return mvarSuspendRefreshTasklist
        End Get
        Set(ByVal value As Boolean)
            mvarSuspendRefreshTasklist = value
        End Set
    End Property

    Protected Property CurrentTaskSet() As VeltaLiaTaskSet
        Get
            Return mvarTaskSet
        End Get
        Set(ByVal value As VeltaLiaTaskSet)
            mvarTaskSet = value
        End Set
    End Property

    Protected Property CurrentCellRowIndex() As Int32
        Get
            Return mvarCurrentCellRowIndex
        End Get
        Set(ByVal value As Int32)
            mvarCurrentCellRowIndex = value
        End Set
    End Property

    Protected Property CurrentCellColumnIndex() As Int32
        Get
            Return mvarCurrentCellColumnIndex
        End Get
        Set(ByVal value As Int32)
            mvarCurrentCellColumnIndex = value
        End Set
    End Property

    Protected Property EditingCellRowIndex() As Int32
        Get
            Return mvarEditingCellRowIndex
        End Get
        Set(ByVal value As Int32)
            mvarEditingCellRowIndex = value
        End Set
    End Property

    Protected Property EditingCellColumnIndex() As Int32
        Get
            Return mvarEditingCellColumnIndex
        End Get
        Set(ByVal value As Int32)
            mvarEditingCellColumnIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Setting replaces the whole list, which LoadChecklist does when no filter is on. The task set
    ''' paths instead clear and refill the same list in place.
    ''' </summary>
    Public Property Checklist() As List(Of String)
        Get
            Return mvarChecklist
        End Get
        Set(ByVal value As List(Of String))
            mvarChecklist = value
        End Set
    End Property

    Public Property RootDataNode() As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode
        Get
            Return mvarRootDataNode
        End Get
        Set(ByVal value As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode)
            mvarRootDataNode = value
        End Set
    End Property

    Public Property RootTreeNode() As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode
        Get
            Return mvarRootTreeNode
        End Get
        Set(ByVal value As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode)
            mvarRootTreeNode = value
        End Set
    End Property

    Protected Property ItemTable() As DataTable
        Get
            Return mvarDeviceTable
        End Get
        Set(ByVal value As DataTable)
            mvarDeviceTable = value
        End Set
    End Property

    Protected Property IsDirty() As Boolean
        Get
            Return mvarIsDirty
        End Get
        Set(ByVal value As Boolean)
            mvarIsDirty = value
        End Set
    End Property

    Protected Property UseTaskSetFilter() As Boolean
        Get
            Return mvarUseTaskSetFilter
        End Get
        Set(ByVal value As Boolean)
            mvarUseTaskSetFilter = value
        End Set
    End Property


#End Region


#Region "Events"


    ''' <summary>
    ''' Restores the saved window size from the global ini file and creates the brush CellPainting
    ''' uses for selected task cells.
    ''' </summary>
    Private Sub VeltaLiaFormTaskChecklist_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Aldenor.Windows.Forms.SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile)
        mbrushHighlight = New SolidBrush(SystemColors.Highlight)
    End Sub

    ''' <summary>
    ''' Disposes what Load and right-clicks created and unhooks the studio events, so a closed form
    ''' is neither held by them nor asked to close again.
    ''' </summary>
    Private Sub VeltaLiaFormTaskChecklist_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        mbrushHighlight.Dispose()
        If Not mvarTaskContextMenu Is Nothing Then mvarTaskContextMenu.Dispose()
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub

    ''' <summary>
    ''' Only rebuilds; this box and the exclude box are not among the saved settings.
    ''' </summary>
    Private Sub chkShowChildren_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowChildren.CheckedChanged
        LoadChecklist()
    End Sub

    Private Sub chkExcludeNoTaskItems_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExcludeNoTaskItems.CheckedChanged
        LoadChecklist()
    End Sub

    ''' <summary>
    ''' Each column box rebuilds and then saves; during Initialize both steps return early.
    ''' </summary>
    Private Sub chkShowColumnDescription_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowColDescription.CheckedChanged
        LoadChecklist()
        SaveSettingsToProjectInfoIni()
    End Sub

    Private Sub chkShowColumnLocationServed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowColLocationServed.CheckedChanged
        LoadChecklist()
        SaveSettingsToProjectInfoIni()
    End Sub

    Private Sub chkShowColLocationInstalled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowColLocationInstalled.CheckedChanged
        LoadChecklist()
        SaveSettingsToProjectInfoIni()
    End Sub

    Private Sub chkShowColItemType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowColItemType.CheckedChanged
        LoadChecklist()
        SaveSettingsToProjectInfoIni()
    End Sub

    Private Sub chkShowColPartNumber_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowColPartNumber.CheckedChanged
        LoadChecklist()
        SaveSettingsToProjectInfoIni()
    End Sub

    Private Sub chkShowColItemPath_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowColItemPath.CheckedChanged
        LoadChecklist()
        SaveSettingsToProjectInfoIni()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Reruns Initialize on the same root. LoadTaskSets resets the task set to "(None)", and the
    ''' saved settings are then applied again.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Initialize(RootTreeNode)
    End Sub

    ''' <summary>
    ''' Saves the window size to the global ini file, which Load reads back.
    ''' </summary>
    Private Sub VeltaLiaFormDeviceChecklist_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Aldenor.Windows.Forms.SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile)
    End Sub

    ''' <summary>
    ''' Applies or clears the task set filter, then saves the choice by name.
    ''' </summary>
    Private Sub cbxTaskSets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxTaskSets.SelectedIndexChanged
        OnSelectedTaskSetChanged()
        SaveSettingsToProjectInfoIni()
    End Sub

    Private Sub cbxItemTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxItemTypes.SelectedIndexChanged
        LoadChecklist()
        SaveSettingsToProjectInfoIni()
    End Sub

    ''' <summary>
    ''' Adds the typed name as a task to every listed item that lacks it, then rebuilds. The items
    ''' come from GetTreeNodeList, not from the grid, so items hidden by the exclude box also get
    ''' the task.
    ''' </summary>
    Private Sub btnCreateTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateTask.Click
        If txtNewTask.Text <> String.Empty Then
            ' Blocks names already shown as a column. With a task set chosen, Checklist holds only
            ' the set's names, so a name outside the set gets through even if items already have
            ' it; the per-item lookup below skips those items.
            If Not Checklist.Contains(txtNewTask.Text) Then
                Dim dgr As DialogResult = VeltaLiaMessageBox.ShowConfirmMessage("This will create a new task on every item in the list.", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                If dgr = DialogResult.OK Then
                    Dim tlResults As VeltaLiaTreeNodeList = GetTreeNodeList()
                    For Each tnNext As VeltaLiaTreeNode In tlResults
                        Dim qnNext As VeltaLiaGraphNode = tnNext.DataNode
                        If qnNext.TaskManager.FindTaskByName(txtNewTask.Text, False) Is Nothing Then
                            Dim tsk As VeltaLiaTaskNode = qnNext.TaskManager.CreateTask(txtNewTask.Text, True)
                        End If
                    Next
                    txtNewTask.Clear()
                    LoadChecklist()
                End If
            Else
                VeltaLiaMessageBox.ShowMessage("Unable to create this task. A task by the same name already exists.")
            End If
        Else
            VeltaLiaMessageBox.ShowMessage("Please specify the task name.")
        End If
    End Sub

    ''' <summary>
    ''' Commits a check box click at once, so CellValueChanged fires on the click instead of when
    ''' the cell loses focus.
    ''' </summary>
    Private Sub dgvChecklist_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvChecklist.CurrentCellDirtyStateChanged
        If dgvChecklist.IsCurrentCellDirty Then dgvChecklist.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub dgvChecklist_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvChecklist.CellPainting
        ' Paints each cell according to its column type and task status.

        If e.RowIndex < 0 Then
            ' Don't perform this operation for the header.
        Else

            ' Get the data row behind the grid row
            Dim drItem As DataRow = CType(dgvChecklist.Rows(e.RowIndex).DataBoundItem, DataRowView).Row
            ' The grid row is mapped to its DataRow through the DataRowView, so this holds when
            ' the grid is sorted.
            Dim cdt As DataTable = drItem.Table

            ' Check if the cell is selected
            Dim fIsCellSelected As Boolean = (e.State And DataGridViewElementStates.Selected) > 0

            ' Get the cell rectangle
            Dim rectCell As Rectangle = dgvChecklist.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            ' Taking one pixel off the width and height keeps the fills off the bottom and right
            ' gridlines.
            rectCell.Offset(0, 0)
            rectCell.Width = rectCell.Width - 1
            rectCell.Height = rectCell.Height - 1
            Dim strColumnName As String = dgvChecklist.Columns(e.ColumnIndex).Name

            ' Static cells are painted white with black text, whether or not they are selected.
            If strColumnName = String.Empty Then
                ' Draw the static cell as a white background with a border and text
                Dim cdgv As DataGridViewTextBoxCell = CType(dgvChecklist.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewTextBoxCell)

                ' Draw the background of the cell as a white rectangle.
                e.Graphics.FillRectangle(Brushes.White, rectCell)

                ' Draw the forground of the cell, then override it with additional text
                e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
                Using sfString As New StringFormat(StringFormatFlags.NoWrap)
                    sfString.Alignment = StringAlignment.Near
                    sfString.LineAlignment = StringAlignment.Center
                    e.Graphics.DrawString(e.FormattedValue.ToString, e.CellStyle.Font, Brushes.Black, rectCell, sfString)
                End Using

                e.Handled = True
                cdgv.ReadOnly = True
            Else

                ' If it's one of the dynamic task columns, perform some updates.
                Dim dcTask As DataColumn = cdt.Columns(strColumnName)
                ' If the row's value is DBNull the item lacks this task. The cell is then filled
                ' grey, or highlighted when selected, and set read-only so it cannot be ticked.
                Dim cbox As DataGridViewCheckBoxCell = CType(dgvChecklist.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewCheckBoxCell)

                ' Make sure only the valid rows are checkboxes.
                If drItem(strColumnName).Equals(DBNull.Value) Then

                    ' Show the cell as a disabled control. Do not prevent the user from 
                    ' selecting the cell by not handling the painting event.
                    e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
                    If fIsCellSelected Then
                        e.Graphics.FillRectangle(mbrushHighlight, rectCell)
                    Else
                        e.Graphics.FillRectangle(Brushes.LightGray, rectCell)
                    End If
                    e.Handled = True
                    cbox.ReadOnly = True

                Else
                    ' Show the cell as a checkbox control

                    ' Set the cell as a checkbox
                    cbox.ReadOnly = False

                    ' Get the task node
                    Dim iQtnId As Integer = drItem("__QTNID")
                    Dim qnParent As VeltaLiaGraphNode = Me.RootDataNode.ParentProject.ProjectGraph.Nodes(iQtnId)
                    ' The task is looked up afresh through the project graph by QTNID and column
                    ' name, not from CellTasks, so the painted status follows the live task. If no
                    ' task is found, the handler leaves painting to the grid's default.
                    Dim tskFound As VeltaLiaTaskNode = qnParent.GetTaskList.FindByName(strColumnName, False)

                    ' Synchronize the task value from the object into the cell.
                    If Not tskFound Is Nothing Then

                        ' Confirm if the checkbox is validated.
                        If SwBoolean.ToBoolean(cbox.Value) <> tskFound.IsComplete.Value Then
                            ' Pushes a value that changed elsewhere into the cell. The flag keeps
                            ' CellValueChanged from treating this write as a user tick and saving
                            ' the task.
                            mvarDisableCellCheckboxValueChangedEvents = True
                            cbox.Value = tskFound.IsComplete.Value
                            mvarDisableCellCheckboxValueChangedEvents = False
                        End If

                        e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)

                        ' Highlight it as selected with highlight color.
                        If fIsCellSelected Then
                            e.Graphics.FillRectangle(mbrushHighlight, rectCell)
                        Else
                            ' Set the cell background according to the task status.
                            Select Case tskFound.Status.Value
                                ' Status strings other than these five get no fill before the
                                ' content is painted.
                                Case "Not Started"
                                    e.Graphics.FillRectangle(Brushes.White, rectCell)
                                Case "In Progress"
                                    e.Graphics.FillRectangle(Brushes.DodgerBlue, rectCell)
                                Case "On Hold"
                                    e.Graphics.FillRectangle(Brushes.Tomato, rectCell)
                                Case "Waiting On Someone"
                                    e.Graphics.FillRectangle(Brushes.Gold, rectCell)
                                Case "Complete"
                                    e.Graphics.FillRectangle(Brushes.LightGreen, rectCell)
                            End Select
                        End If

                        ' Paint the foreground.
                        e.PaintContent(e.ClipBounds)
                        ' Only the content is painted after the custom fill, so the grid's
                        ' standard background does not cover it.
                        e.Handled = True
                    End If

                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a user's tick back to the task: it sets IsComplete and Status, stamps both times, and
    ''' saves that item's task list.
    ''' </summary>
    Private Sub dgChecklist_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvChecklist.CellValueChanged

        ' Set only while CellPainting copies a task value into its cell.
        If mvarDisableCellCheckboxValueChangedEvents Then
            Exit Sub
        End If

        Dim tskForCell As VeltaLiaTaskNode = GetTaskForDataGridViewCell(e.RowIndex, e.ColumnIndex)

        If Not tskForCell Is Nothing Then
            ' The cell value is turned into text and then converted to Boolean, so "True" gives
            ' True and "False" gives False.
            Dim fIsDone As Boolean = dgvChecklist.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
            Dim qnCell As VeltaLiaGraphNode = GetQtNodeForDataGridViewRow(e.RowIndex)

            ' Unticking sets Not Started, whatever the status was before the task was ticked.
            If fIsDone Then
                tskForCell.IsComplete.Value = True
                tskForCell.Status.Value = "Complete"
            Else
                tskForCell.IsComplete.Value = False
                tskForCell.Status.Value = "Not Started"
            End If

            ' Both timestamps take the current local time.
            tskForCell.LastUpdated.Value = DateTime.Now
            tskForCell.LastModifiedDate.Value = DateTime.Now

            ' Save the task.
            qnCell.TaskManager.SaveTaskList()

        End If
    End Sub

    ' Flag set while the mouse button is held down over the grid.
    Private mvarMouseIsDown As Boolean = False

    Private Sub dgvChecklist_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvChecklist.MouseDown
        ' Before you select another cell using the mouse, save the task.
        uctTaskEditor.ValidateAndSaveTasks(False)

        ' The flag makes SelectionChanged, which fires as the selection moves during a drag, leave
        ' the editor update to MouseUp.
        mvarMouseIsDown = True
    End Sub

    Private Sub dgvChecklist_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvChecklist.MouseUp
        ' Mouse up means that the selection of the grid is determined, so show its task properties.
        ' Disable the flag for the mousedown event.
        mvarMouseIsDown = False
        ShowTaskPropertiesForSelectedCells()
    End Sub

    Private Sub dgvChecklist_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvChecklist.SelectionChanged
        ' If mouse is down, do not show task properties yet.
        If mvarMouseIsDown Then Exit Sub

        ' Otherwise if the user selected cells using the keyboard, then show the properties.
        ShowTaskPropertiesForSelectedCells()
    End Sub

    ''' <summary>
    ''' A single left click selects the column cell by cell, because SelectionMode is CellSelect.
    ''' With Ctrl or Shift held the column is added to the current selection; the two masked key
    ''' values are combined as integers, and any nonzero result counts as held.
    ''' </summary>
    Private Sub dgvChecklist_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvChecklist.ColumnHeaderMouseClick
        ' Clicking on the column header selects entire columns.

        ' Confirm the mouse is left click and confirm not controlclick.
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 1 Then

            ' Unless control is held down or shift is held down, clear the selection
            If (Control.ModifierKeys And Keys.Control) Or (Control.ModifierKeys And Keys.Shift) Then
                ' Multiselections. Do not clear the selection.
            Else
                ' Single selection. Clear the selection before beginning.
                dgvChecklist.ClearSelection()
            End If

            ' Select the column
            For Each dgr As DataGridViewRow In dgvChecklist.Rows
                dgr.Cells(e.ColumnIndex).Selected = True
            Next

        End If
    End Sub

    Private Sub dgvChecklist_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvChecklist.RowHeaderMouseClick
        ' Clicking on a row select rows.

        ' Confirm the mouse is left click and confirm not controlclick.
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 1 Then

            ' Unless control is held down or shift is held down, clear the selection
            If (Control.ModifierKeys And Keys.Control) Or (Control.ModifierKeys And Keys.Shift) Then
                ' Multiselections. Do not clear the selection.
            Else
                ' Single selection. Clear the selection before beginning.
                dgvChecklist.ClearSelection()
            End If

            Dim dgrRow As DataGridViewRow = dgvChecklist.Rows(e.RowIndex)

            ' Select the row
            For intColumnItr As Integer = StaticColumnCount To dgvChecklist.Columns.Count - 1
                ' Only task columns are selected, starting at StaticColumnCount, so the row's
                ' static cells stay unselected.
                dgrRow.Cells(intColumnItr).Selected = True
            Next

        End If
    End Sub


    ''' <summary>
    ''' Saves the editor's pending changes, then switches it to match the selection: neutral for no
    ''' tasks, single edit for one, multiple edit for several. Selected cells without a task add
    ''' nothing, so a selection of grey cells only leaves the editor neutral.
    ''' </summary>
    Private Sub ShowTaskPropertiesForSelectedCells()

        ' Before you select another cell using the mouse, save the task.
        uctTaskEditor.ValidateAndSaveTasks(False)

        ' Get a list of tasks and show that information in the editor.
        Dim listTasks As VeltaLiaTaskList = SelectedTaskList()
        If listTasks.Count = 0 Then
            ' Nothing selected.
            txtCurrentTaskParent.Text = String.Empty
            uctTaskEditor.SetFormModeNeutral()
        ElseIf listTasks.Count = 1 Then
            ' One item selected
            txtCurrentTaskParent.Text = listTasks(0).ParentNode.Name.Value
            uctTaskEditor.SetFormModeEditSingle(listTasks(0), True)
        Else
            ' Multiple items selected
            txtCurrentTaskParent.Text = "(" & listTasks.Count & " Selected Tasks)"
            uctTaskEditor.SetFormModeEditMultiple(listTasks, False)
        End If


    End Sub

    ''' <summary>
    ''' A right-click on a task cell builds a new menu from what the selection holds; clicks on
    ''' headers or static cells are ignored.
    ''' </summary>
    Private Sub dgvChecklist_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvChecklist.CellMouseClick
        If e.Button = MouseButtons.Right Then
            If e.RowIndex < 0 Then Exit Sub
            If e.ColumnIndex < StaticColumnCount Then Exit Sub

            Dim cell As DataGridViewCell = dgvChecklist.Rows(e.RowIndex).Cells(e.ColumnIndex)

            ' A right-click outside the current selection replaces it with that one cell before
            ' the menu is built.
            If Not cell.Selected Then
                dgvChecklist.ClearSelection()
                cell.Selected = True
            End If

            If Not mvarTaskContextMenu Is Nothing Then mvarTaskContextMenu.Dispose()
            Dim cmsMenu As New ContextMenuStrip
            mvarTaskContextMenu = cmsMenu
            Dim evt As New EventHandler(AddressOf TaskContextMenu_OnClick)

            ' Create menu items for actions that are possible to execute on the cells.
            Dim listTasks As VeltaLiaTaskList = SelectedTaskList()
            ' Fewer tasks than selected cells means some selected cell has no task, e.g. 3 cells
            ' holding 2 tasks, so Add is offered. Static cells also count in SelectedCells, so a
            ' selection that includes them also offers Add.
            If listTasks.Count < dgvChecklist.SelectedCells.Count Then
                Dim tsm As New ToolStripMenuItem("Add Task to Selected Items...", Nothing, evt)
                tsm.Tag = "AddTaskToAll"
                cmsMenu.Items.Add(tsm)
            End If

            If listTasks.Count > 0 Then
                Dim tsm As New ToolStripMenuItem("Remove Task from Selected Items...", Nothing, evt)
                tsm.Tag = "RemoveTaskFromAll"
                cmsMenu.Items.Add(tsm)
            End If

            ' If there are no actions available, cancel the operation.
            If cmsMenu.Items.Count = 0 Then
                Exit Sub
            End If

            ' Convert column and row coordinates to grid coordinates for displaying the context menu.
            Dim rectScreen As Rectangle = dgvChecklist.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)
            Dim ptScreen As New Point(rectScreen.X + e.X, rectScreen.Y + e.Y)

            ' Show the menu.
            cmsMenu.Show(dgvChecklist, ptScreen)

        End If
    End Sub

    ''' <summary>
    ''' The clicked item's Tag string picks the action.
    ''' </summary>
    Private Sub TaskContextMenu_OnClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tsm As ToolStripMenuItem = sender
        Dim strTag As String = tsm.Tag

        Select Case strTag
            Case "AddTaskToAll"
                CreateTaskOnSelectedItems()
            Case "RemoveTaskFromAll"
                DeleteTaskFromSelectedItems()
        End Select

    End Sub

    ''' <summary>
    ''' Walks the selected cells ordered by row, then column. For each task cell whose item lacks
    ''' the column's task it creates one, then rebuilds once at the end; static cells and items that
    ''' already have the task are skipped.
    ''' </summary>
    Private Sub CreateTaskOnSelectedItems()
        Dim listSelected As New VeltaLiaFormTaskChecklist.SwDataGridViewSortedCellList(dgvChecklist.SelectedCells)
        For Each cell As DataGridViewCell In listSelected
            If cell.ColumnIndex >= StaticColumnCount Then
                ' Create a task.
                Dim strTaskName As String = dgvChecklist.Columns(cell.ColumnIndex).HeaderText
                Dim qn As VeltaLiaGraphNode = GetQtNodeForDataGridViewRow(cell.RowIndex)
                If qn.TaskManager.FindTaskByName(strTaskName, False) Is Nothing Then
                    Dim tsk As VeltaLiaTaskNode = qn.TaskManager.CreateTask(strTaskName, True)
                End If
            End If
        Next
        LoadChecklist()

    End Sub

    ''' <summary>
    ''' Asks for confirmation only when more than one task is selected, so a single task is deleted
    ''' without a prompt. Selected cells without a task contribute nothing.
    ''' </summary>
    Private Sub DeleteTaskFromSelectedItems()
        Dim listTasks As VeltaLiaTaskList = SelectedTaskList()
        If listTasks.Count > 1 Then
            If VeltaLiaMessageBox.ShowConfirmMessage("Delete the " & listTasks.Count & " selected tasks?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        For Each tsk As VeltaLiaTaskNode In listTasks
            ' Each task is deleted through its own parent node's task manager, so a selection can
            ' span many items.
            tsk.ParentNode.TaskManager.DeleteTask(tsk)
        Next

        LoadChecklist()

    End Sub

#Region " Reports "

    ''' <summary>
    ''' Hands this form to the reports dialog and shows it modally.
    ''' </summary>
    Private Sub btnExportToExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRunReport.Click
        Dim frmReports As New VeltaLiaFormTaskChecklistReports
        frmReports.Initialize(Me)
        frmReports.ShowDialog()
    End Sub

#End Region


#Region " Task Sets "


    ''' <summary>
    ''' Editing task sets needs a writable project. After the dialog closes, the combo is reloaded
    ''' and the previous choice is set again.
    ''' </summary>
    Private Sub btnManageTaskSets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnManageTaskSets.Click
        If VeltaLiaGlobals.Current.CurrentProject.IsReadOnly Then
            VeltaLiaMessageBox.ShowMessage("In order to edit the Task Sets, the project must be Checked Out." & vbCrLf & vbCrLf & _
                    "To check out the Project, choose 'Check Out Project' from the File menu.")
        Else
            Dim frmManageTaskSets As New VeltaLiaFormManageTaskSets
            frmManageTaskSets.Initialize()

            frmManageTaskSets.ShowDialog()
            ' Set Last Selected Value
            Dim objCurrentSelectedValue As Object = cbxTaskSets.SelectedItem
            LoadTaskSets()
            ' Reset Last Selected Value
            cbxTaskSets.SelectedItem = objCurrentSelectedValue
        End If

    End Sub

    ''' <summary>
    ''' Fills the combo with a "(None)" placeholder, then the project's task sets, and selects the
    ''' placeholder. That selection fires the handler, which clears any active filter.
    ''' </summary>
    Private Sub LoadTaskSets()
        cbxTaskSets.Items.Clear()

        cbxTaskSets.Text = ""

        Dim tslList As VeltaLiaTaskSetList = Me.RootDataNode.ParentProject.TaskSetManager.TaskSets
        cbxTaskSets.DisplayMember = "SetName"

        ' A new, unsaved task set object used only as the placeholder; OnSelectedTaskSetChanged
        ' recognises it by its name.
        Dim tnDummy As New VeltaLiaTaskSet
        tnDummy.SetName = "(None)"
        cbxTaskSets.Items.Add(tnDummy)

        For Each nd As VeltaLiaTaskSet In tslList
            cbxTaskSets.Items.Add(nd)
        Next

        cbxTaskSets.SelectedItem = tnDummy
    End Sub


    ''' <summary>
    ''' A set other than the placeholder replaces Checklist with the set's item descriptions in set
    ''' order, turns the filter on and rebuilds. The placeholder, or no selection, clears the
    ''' filter. Sets are told from the placeholder by name, so any set named "(None)" acts as the
    ''' placeholder.
    ''' </summary>
    Private Sub OnSelectedTaskSetChanged()
        If Not cbxTaskSets.SelectedItem Is Nothing AndAlso cbxTaskSets.SelectedItem.ToString <> String.Empty Then

            ' Get settings for the selected Task Set filter.
            Dim tslSelected As VeltaLiaTaskSet = cbxTaskSets.SelectedItem

            If Not tslSelected Is Nothing AndAlso tslSelected.SetName <> "(None)" Then

                ' Compose a filtered Task Checklist from the TaskList
                Checklist.Clear()
                ' Checklist is refilled in place; with the filter on, LoadChecklist keeps it as it
                ' stands.
                For Each nd As VeltaLiaTaskSetItem In tslSelected
                    Checklist.Add(nd.Description.Value)

                Next

                ' Filter the view with the checklist.
                UseTaskSetFilter = True
                CurrentTaskSet = tslSelected

                ' Load the checklist
                LoadChecklist()

            Else
                ' Show the complete list of tasks
                ClearTaskSetFilter()
            End If

        Else

            ' Show the complete list of tasks
            ClearTaskSetFilter()
        End If
    End Sub


    ''' <summary>
    ''' Does nothing when the filter is already off, so choosing "(None)" again rebuilds nothing.
    ''' Checklist keeps the set's names until the LoadChecklist call below rebuilds it from all
    ''' tasks.
    ''' </summary>
    Private Sub ClearTaskSetFilter()
        If UseTaskSetFilter Then
            UseTaskSetFilter = False
            CurrentTaskSet = Nothing
            cbxTaskSets.Text = ""
            LoadChecklist()
        End If
    End Sub


#End Region


    ''' <summary>
    ''' When a task set is chosen and the project is writable, dragging a task column moves the
    ''' dragged item within CurrentTaskSet by successive swaps, then copies the new order into
    ''' Checklist. Example: with 2 static columns, a column dropped at display index 2 targets set
    ''' position 0; if the item sat at 3, it is swapped 3 with 2, then 2 with 1, then 1 with 0.
    ''' </summary>
    Private Sub dgvChecklist_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgvChecklist.ColumnDisplayIndexChanged
        If TypeOf e.Column Is DataGridViewCheckBoxColumn Then
            If UseTaskSetFilter Then
                If Not RootDataNode.ParentProject.IsReadOnly Then
                    Dim iColumnDestinationIndex As Integer = e.Column.DisplayIndex - StaticColumnCount
                    Dim tskBeingMoved As VeltaLiaTaskSetItem = CurrentTaskSet.FindByDescription(e.Column.HeaderText)
                    Dim i1 As Integer = CurrentTaskSet.IndexOf(tskBeingMoved)

                    Dim iDirection As Integer = 0
                    If iColumnDestinationIndex < i1 Then iDirection = -1 Else iDirection = 1

                    ' Each pass swaps the moving item one step toward the target, so the items in
                    ' between shift by one.
                    While iColumnDestinationIndex <> i1
                        Dim i2 As Integer = i1 + iDirection
                        ' Reorder
                        CurrentTaskSet(i1) = CurrentTaskSet(i2)
                        CurrentTaskSet(i2) = tskBeingMoved
                        i1 = i2
                    End While

                    Checklist.Clear()
                    For Each tsk As VeltaLiaTaskSetItem In CurrentTaskSet
                        Checklist.Add(tsk.Description.Value)
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub uctTaskEditor_TaskChanged(ByVal sender As Object, ByVal e As VeltaLiaUctTaskEditor.TaskEditorEventArgs) Handles uctTaskEditor.TaskChanged

    End Sub

    ''' <summary>
    ''' Deletes the task at the current cell after a Yes answer, then writes DBNull into the cell so
    ''' it repaints grey and read-only without a rebuild.
    ''' </summary>
    Private Sub DeleteTask()
        Dim tskFound As VeltaLiaTaskNode = GetTaskForDataGridViewCell(CurrentCellRowIndex, CurrentCellColumnIndex)
        Dim qn As VeltaLiaGraphNode = GetQtNodeForDataGridViewRow(CurrentCellRowIndex)
        If Not tskFound Is Nothing AndAlso Not qn Is Nothing Then
            Dim dlgResults As DialogResult = VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete this item?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dlgResults = DialogResult.Yes Then
                qn.TaskManager.DeleteTask(tskFound)
                dgvChecklist.Rows(CurrentCellRowIndex).Cells(CurrentCellColumnIndex).Value = DBNull.Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the column's task on the current row's item if it is missing, then writes False into
    ''' the cell so it paints as an unticked box without a rebuild.
    ''' </summary>
    Private Sub AddTask()
        Dim qn As VeltaLiaGraphNode = GetQtNodeForDataGridViewRow(CurrentCellRowIndex)
        If Not qn Is Nothing Then
            Dim strTaskName As String = dgvChecklist.Columns(CurrentCellColumnIndex).HeaderText
            If qn.TaskManager.FindTaskByName(strTaskName, False) Is Nothing Then
                Dim tsk As VeltaLiaTaskNode = qn.TaskManager.CreateTask(strTaskName, True)
                dgvChecklist.Rows(CurrentCellRowIndex).Cells(CurrentCellColumnIndex).Value = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checked first by CellValueChanged.
    ''' </summary>
    Private mvarDisableCellCheckboxValueChangedEvents As Boolean = False

    ''' <summary>
    ''' Maps a grid row to its graph node through the bound DataRow's __QTNID and the project
    ''' graph's Nodes, so it holds when the grid is sorted.
    ''' </summary>
    Public Function GetQtNodeForDataGridViewRow(ByVal intRowIndex As Int32) As VeltaLiaGraphNode

        Dim qn As VeltaLiaGraphNode = Nothing

        Dim drItem As DataRow = CType(dgvChecklist.Rows(intRowIndex).DataBoundItem, DataRowView).Row
        Dim iQtnId As Integer = drItem("__QTNID")
        qn = RootDataNode.ParentProject.ProjectGraph.Nodes(iQtnId)

        Return qn
    End Function

    ''' <summary>
    ''' GetUpperBound gives the highest first index, which is the listed item count before exclusion
    ''' minus one, e.g. 4 for five items.
    ''' </summary>
    Public Function GetCellTasksNodeCount() As Integer
        Return CellTasks.GetUpperBound(0)
    End Function

    ''' <summary>
    ''' intColumnIndex must be a task column, at or beyond StaticColumnCount, or the array index
    ''' goes negative. intRowIndex is a grid row, in the grid's current sort order.
    ''' Returns Nothing for a cell whose item has no such task.
    ''' </summary>
    Public Function GetTaskForDataGridViewCell(ByVal intRowIndex As Int32, ByVal intColumnIndex As Int32) As VeltaLiaTaskNode
        Dim tsk As VeltaLiaTaskNode = Nothing
        ' Example: with 3 static columns, grid column 5 reads Checklist entry 2.
        tsk = CellTasks(GetItemTableRowIndex(intRowIndex), intColumnIndex - StaticColumnCount)
        Return tsk
    End Function

    ''' <summary>
    ''' The position in ItemTable, and so in CellTasks, of the row bound to this grid row.
    ''' </summary>
    Private Function GetItemTableRowIndex(ByVal intRowIndex As Int32) As Int32
        ' IndexOf scans the rows of ItemTable, so each lookup takes time in proportion to the row
        ' count.
        Return ItemTable.Rows.IndexOf(CType(dgvChecklist.Rows(intRowIndex).DataBoundItem, DataRowView).Row)
    End Function

    ''' <summary>
    ''' Created only by LoadChecklist, and Nothing until its first full run.
    ''' </summary>
    Private CellTasks(,) As VeltaLiaTaskNode

    ''' <summary>
    ''' Collects the tasks of the selected task cells in SelectedCells order, skipping static cells
    ''' and cells without a task.
    ''' </summary>
    Private Function SelectedTaskList() As Aldenor.Qt.Node.Tasks.VeltaLiaTaskList
        Dim iColumn As Integer
        Dim listOut As New Aldenor.Qt.Node.Tasks.VeltaLiaTaskList
        For Each cell As DataGridViewCell In dgvChecklist.SelectedCells
            If cell.ColumnIndex >= StaticColumnCount Then
                iColumn = cell.ColumnIndex - StaticColumnCount
                Dim tsk As VeltaLiaTaskNode = CellTasks(GetItemTableRowIndex(cell.RowIndex), iColumn)
                If Not tsk Is Nothing Then
                    listOut.Add(tsk)
                End If
            End If
        Next
        Return listOut
    End Function


#Region "IniFile"

    ''' <summary>
    ''' Writes one line of ;key:value pairs as the TaskCheckListSettings entry of the "Node
    ''' &lt;QTNID&gt;" section. Only checked column boxes are written, and the task set is stored by
    ''' name, the placeholder included. Example: placeholder chosen, item type Unknown and only Item
    ''' Path shown gives ;TaskSet:(None);ShowColItemPath:true.
    ''' </summary>
    Private Sub SaveSettingsToProjectInfoIni()
        If RootDataNode Is Nothing Then Exit Sub ' root node uninitialized
        If SuspendRefreshTasklist Then Exit Sub ' form is still initializing
        Dim iniProjInfo As SwIniFile = VeltaLiaGlobals.Current.CurrentProject.IniFile
        If iniProjInfo Is Nothing Then Exit Sub ' invalid ini file.

        Dim sbSettings As New StringBuilder

        ' Record the task set
        If Not cbxTaskSets.SelectedItem Is Nothing Then
            sbSettings.Append(";TaskSet:" & CType(cbxTaskSets.SelectedItem, VeltaLiaTaskSet).SetName)
        End If

        ' Record the item type
        Dim tvSetName As VeltaLiaGraphNodeSetName = VeltaLiaGraphNodeSet.GetComboBoxSelectedValue(cbxItemTypes)
        ' Unknown is left out, so loading keeps the item type Initialize selected.
        If tvSetName <> VeltaLiaGraphNodeSetName.Unknown Then
            sbSettings.Append(";ItemType:" & tvSetName.ToString)
        End If

        ' Static columns to display
        If chkShowColDescription.Checked Then sbSettings.Append(";ShowColDescription:true")
        If chkShowColItemPath.Checked Then sbSettings.Append(";ShowColItemPath:true")
        If chkShowColItemType.Checked Then sbSettings.Append(";ShowColItemType:true")
        If chkShowColLocationInstalled.Checked Then sbSettings.Append(";ShowColLocationInstalled:true")
        If chkShowColLocationServed.Checked Then sbSettings.Append(";ShowColLocationServed:true")
        If chkShowColPartNumber.Checked Then sbSettings.Append(";ShowColPartNumber:true")

        iniProjInfo.WriteEntry("Node " & RootDataNode.QTNID.ToString, "TaskCheckListSettings", sbSettings.ToString)

    End Sub

    ''' <summary>
    ''' Reads the saved line back into the controls. A missing ShowCol key unchecks its box, so only
    ''' keys that are present show their columns.
    ''' </summary>
    Private Sub LoadSettingsFromProjectInfoIni()

        ' Settings won't load if the root node is uninitialized.
        If RootDataNode Is Nothing Then Exit Sub

        ' Remember the current SuspendRefreshTasklist value, which is restored at the end of this method.
        Dim fSuspendRefreshTasklistPrevious As Boolean = SuspendRefreshTasklist

        ' Get the ini file to read from.
        Dim iniProjInfo As SwIniFile = VeltaLiaGlobals.Current.CurrentProject.IniFile
        If iniProjInfo Is Nothing Then Exit Sub ' invalid ini file.

        ' Read from the ini file
        Dim strContents As String = iniProjInfo.ReadEntry("Node " & RootDataNode.QTNID.ToString, "TaskCheckListSettings", "", False)

        ' With nothing saved, the controls keep their current state, and the item type stays at
        ' the first entry chosen by Initialize.
        If strContents = String.Empty Then Exit Sub ' no settings available
        Dim params As SwParameterCollection = SwParameterCollection.FromString(strContents, ";", ":")
        Dim strTaskSet As String = params.GetParameterString("TaskSet", "")

        If strTaskSet <> String.Empty Then
            ' The task set is matched by name among the combo items, the placeholder included;
            ' with no match the current choice stays.
            For Each TaskSet As VeltaLiaTaskSet In cbxTaskSets.Items
                If TaskSet.SetName = strTaskSet Then
                    cbxTaskSets.SelectedItem = TaskSet
                    Exit For
                End If
            Next
        End If

        ' Show the item type
        Dim strItemTypes As String = params.GetParameterString("ItemType", "")
        If strItemTypes <> String.Empty Then
            VeltaLiaGraphNodeSet.SetComboBoxSelectedValue(cbxItemTypes, strItemTypes)
        End If

        ' Static columns to display
        chkShowColDescription.Checked = params.ParameterExists("ShowColDescription")
        ' Presence of the key is enough, since SaveSettingsToProjectInfoIni only writes these keys
        ' as true.
        chkShowColItemPath.Checked = params.ParameterExists("ShowColItemPath")
        chkShowColItemType.Checked = params.ParameterExists("ShowColItemType")
        chkShowColLocationInstalled.Checked = params.ParameterExists("ShowColLocationInstalled")
        chkShowColLocationServed.Checked = params.ParameterExists("ShowColLocationServed")
        chkShowColPartNumber.Checked = params.ParameterExists("ShowColPartNumber")

        ' Re-Enable refresh updates for the form.
        SuspendRefreshTasklist = fSuspendRefreshTasklistPrevious

    End Sub

#End Region


    ''' <summary>
    ''' Copies a selected-cell collection and sorts it by row index, then column index, so
    ''' CreateTaskOnSelectedItems processes cells in grid order whatever order they were selected
    ''' in.
    ''' </summary>
    Public Class SwDataGridViewSortedCellList
        Inherits List(Of DataGridViewCell)

        Public Sub New(ByVal listSelected As DataGridViewSelectedCellCollection)
            For Each cell As DataGridViewCell In listSelected
                Me.Add(cell)
            Next

            Me.Sort(New CellComparer)
        End Sub

        Public Class CellComparer
            Implements IComparer(Of DataGridViewCell)

            ''' <summary>
            ''' Rows are compared first; columns only decide between cells in the same row.
            ''' </summary>
            Public Overloads Function Compare(ByVal x As System.Windows.Forms.DataGridViewCell, ByVal y As System.Windows.Forms.DataGridViewCell) As Integer Implements System.Collections.Generic.IComparer(Of System.Windows.Forms.DataGridViewCell).Compare
                If x.RowIndex <> y.RowIndex Then
                    Return SwInteger.CompareGood(x.RowIndex, y.RowIndex)
                Else
                    Return SwInteger.CompareGood(x.ColumnIndex, y.ColumnIndex)
                End If
            End Function
        End Class
    End Class


#End Region

End Class
End Namespace
