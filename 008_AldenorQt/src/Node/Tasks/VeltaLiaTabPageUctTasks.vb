' A property page that lists a graph node's tasks and notes in a list view and drives an embedded
' task editor control. LoadPageFromNode hands the node to the editor. LoadTasks then asks the node
' to fill a dictionary keyed by location and turns each non-deleted task into a row whose Tag
' holds the task object. A selection change saves pending editor work, then switches the editor
' between neutral, single-edit and multi-edit modes. The editor's TaskChanged event rebuilds the
' list and reselects an updated task.
Imports Aldenor.Windows.Forms.SwForm
Imports Aldenor.Windows.Forms.SwListView
Imports Aldenor.Windows.Forms.SwListViewItemComparer
Imports Aldenor.Qt.UI.Application.VeltaLiaMessageBox
Imports Aldenor.Qt.Node.Tasks.VeltaLiaUctTaskEditor
Imports Aldenor.Types.SwString
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Dx.VeltaLiaDx
Imports Aldenor.Types

Namespace Node.Tasks
Public Class VeltaLiaTabPageUctTasks
    Inherits VeltaLiaPropertyPageUserControl

    ''' <summary>
    ''' Passed to PopulateTaskDictionary to choose between this node's tasks and a recursive
    ''' gathering. While false, the Location column is collapsed.
    ''' </summary>
    Private mvarRecursive As Boolean = False
    ''' <summary>
    ''' Holds the Location column width while that column is hidden, because hiding sets the real
    ''' width to 0. Defaults to 100.
    ''' </summary>
    Private mvarLocationWidth As Integer = 100

#Region " Properties "

    ''' <summary>
    ''' Passes straight through to the base class node. LoadTasks returns at once while it is
    ''' Nothing.
    ''' </summary>
    Public Shadows Property QtNode() As VeltaLiaGraphNode
        Get
            Return MyBase.QtNode
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            MyBase.QtNode = value
        End Set
    End Property
    Public Property LocationWidth() As Integer
        Get
            Return mvarLocationWidth
        End Get
        Set(ByVal Value As Integer)
            mvarLocationWidth = Value
        End Set
    End Property
    Public Property Recursive() As Boolean
        Get
            Return mvarRecursive
        End Get
        Set(ByVal Value As Boolean)
            mvarRecursive = Value
        End Set
    End Property


#End Region     ' Properties

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The editor is initialized before SetFormModeNeutral, because that method calls into the
        ' editor.
        uctTaskEditor.Initialize()

        SetFormModeNeutral()

        ' Manage Image List
        lvTasks.SmallImageList.Images.Add("Note", My.Resources.Icons.Note)
        ' These image keys must match the ImageKey strings assigned in LoadTasks.
        lvTasks.SmallImageList.Images.Add("TaskOpen", My.Resources.Icons.TaskOpen)
        lvTasks.SmallImageList.Images.Add("TaskClosed", My.Resources.Icons.TaskClosed)
        lvTasks.SmallImageList.Images.Add("ChecklistItem", My.Resources.Icons.ChecklistItem)
        lvTasks.SmallImageList.Images.Add("ChecklistItemComplete", My.Resources.Icons.ChecklistItemComplete)
        lvTasks.FormatSetSortingArrows()

        lvTasks.FormatListView(View.Details, True, True)
        lvTasks.HideSelection = False
        ' The seven types line up with the seven columns each row fills: display order,
        ' description, location, status, priority, assigned to and due date. The first column is
        ' LargeInt, so sorting by column 0 orders rows numerically by display order.
        lvTasks.SetColumnTypes(New ListViewItemDataTypes() {ListViewItemDataTypes.LargeInt, _
                        ListViewItemDataTypes.AlphaNumeric, ListViewItemDataTypes.AlphaNumeric, _
                        ListViewItemDataTypes.AlphaNumeric, ListViewItemDataTypes.AlphaNumeric, _
                        ListViewItemDataTypes.AlphaNumeric, ListViewItemDataTypes.DateTimeColumn})
        lvTasks.SortByColumn(0)

    End Sub     ' new

#End Region     ' Constructor

#Region " Base Class Method Overrides "

    Public Overrides Function LoadPageFromNode() As String
        ' If the box was checked, unchecking it raises CheckedChanged, which stores the Location
        ' width and reloads once before the reload below.
        chkRecursive.Checked = False
        ' The editor gets the node before the list is built, so create mode can attach new items
        ' to it.
        uctTaskEditor.CurrentQtNode = QtNode

        ' Widths saved by HideControl are restored here, with 100 as the default.
        LoadColumnWidthsFromIniFile(Me.ParentForm, lvTasks, VeltaLiaGlobals.Current.IniFile, 100)

        Return LoadTasks()
    End Function
    Private Function LoadTasks() As String
        If QtNode Is Nothing Then
            Return String.Empty
        End If
        lvTasks.Items.Clear()
        SetFormModeNeutral()
        ' Setting Recursive directly only hides the column. Only the checkbox handler restores its
        ' width.
        If Recursive = False Then
            colLocation.Width = 0
        End If

        ' Build collection of tasks
        Dim objTasks As New Dictionary(Of String, VeltaLiaTaskList)
        ' Starts from an empty location string. Each key is a location, and it maps to the task
        ' list found there.
        QtNode.PopulateTaskDictionary(mvarRecursive, String.Empty, objTasks)

        ' Populate list view
        Dim strItems As New List(Of String) ' Build list of what's in the listview
        For Each strLocation As String In objTasks.Keys
            Dim objTaskList As VeltaLiaTaskList = objTasks(strLocation)
            For Each qtTask As VeltaLiaTaskNode In objTaskList
                ' Tasks whose sync status is Deleted stay in the node's lists but are never shown.
                If qtTask.TaskStatus.Value <> VeltaLiaTaskSynchStatus.Deleted Then ' Skip deleted tasks
                    Dim lvItem As New ListViewItem(qtTask.DisplayOrder.ToString)
                    lvItem.Name = qtTask.Description.Value
                    strItems.Add(lvItem.Name)
                    lvItem.SubItems.Add(qtTask.Description.Value)
                    lvItem.SubItems.Add(strLocation)
                    If qtTask.IsTask.Value Then
                        lvItem.SubItems.Add(qtTask.Status.Value)
                        Select Case qtTask.Priority.Value
                            Case VeltaLiaTaskPriority.Low
                                lvItem.SubItems.Add("Low")
                            Case VeltaLiaTaskPriority.Medium
                                lvItem.SubItems.Add("Medium")
                            Case VeltaLiaTaskPriority.High
                                lvItem.SubItems.Add("High")
                        End Select
                        lvItem.SubItems.Add(qtTask.AssignedToDisplayText(VeltaLiaTaskNode.AssignedToDisplayTextOptions.None))
                        ' An empty date shows as a blank cell rather than as a formatted
                        ' placeholder date.
                        If SwDate.IsEmptyDate(qtTask.DueDate.Value) Then
                            lvItem.SubItems.Add("")
                        Else
                            lvItem.SubItems.Add(qtTask.DueDate.Value.ToShortDateString)
                        End If
                        ' The icon is chosen from two flags. Checklist versus normal picks the
                        ' family, and complete versus open picks the state, for four possible
                        ' keys.
                        If qtTask.IsChecklistTask.Value Then
                            ' Checklist task
                            If qtTask.IsComplete.Value = True Then
                                lvItem.ImageKey = "ChecklistItemComplete"
                            Else
                                lvItem.ImageKey = "ChecklistItem"
                            End If
                        Else
                            ' Normal Task
                            If qtTask.IsComplete.Value = True Then
                                lvItem.ImageKey = "TaskClosed"
                            Else
                                lvItem.ImageKey = "TaskOpen"
                            End If
                        End If
                        ' The row's check box mirrors completion, for both checklist and normal
                        ' tasks.
                        lvItem.Checked = qtTask.IsComplete.Value
                    Else
                        lvItem.ImageKey = "Note"
                        ' Notes get four blank sub-items so that their rows have the same seven
                        ' columns as task rows.
                        lvItem.SubItems.Add("")
                        lvItem.SubItems.Add("")
                        lvItem.SubItems.Add("")
                        lvItem.SubItems.Add("")
                    End If
                    ' GetSelectedTasks, DeleteTasks and the TaskChanged handler all read the task
                    ' back from Tag. The TaskChanged handler matches it by reference.
                    lvItem.Tag = qtTask
                    lvTasks.Items.Add(lvItem)
                End If
            Next qtTask
        Next strLocation
        ' LoadTasks returns an empty string on every path.
        Return String.Empty
    End Function
    Public Overrides Function ValidatePage() As Boolean
        ' Validation is left wholly to the editor. The list itself holds no edits.
        Return uctTaskEditor.ValidateForm(True)
    End Function
    Public Overrides Function IsPageDirty() As Boolean
        ' The page is dirty only when the editor is.
        Return uctTaskEditor.IsDirty
    End Function
    Public Overrides Function ConfirmSave() As Boolean
        Return True
    End Function
    Public Overrides Function SavePageToNode() As String
        ' On failure a message string is returned, and on success an empty string.
        If uctTaskEditor.SaveTasks(True) = False Then
            Return "Unable to Save Task(s)"
        End If
        Return String.Empty
    End Function
    Public Overrides Sub HideControl()
        ' Pairs with the width load in LoadPageFromNode, so column widths persist between showings
        ' of the page.
        SaveColumnWidthsToIniFile(Me.ParentForm, lvTasks, VeltaLiaGlobals.Current.IniFile)
    End Sub

#End Region     ' Base Class Method Overrides

#Region " Task Operations "

    Private Sub lvTasks_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvTasks.KeyDown
        If e.KeyCode = Keys.Delete Then
            DeleteTasks()
        End If
    End Sub
    Public Sub DeleteTasks()
        ' Does nothing when no row is selected. The prompt says "this item?" for one row and
        ' "these items?" for several.
        If lvTasks.SelectedItems.Count > 0 Then
            Dim strPlural As String = String.Empty
            If lvTasks.SelectedItems.Count = 1 Then
                strPlural = "this item?"
            Else
                strPlural = "these items?"
            End If
            Dim objResult As DialogResult = Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete " & strPlural, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If objResult = DialogResult.OK Then
                For Each lvItem As ListViewItem In lvTasks.SelectedItems
                    Dim qtTask As VeltaLiaTaskNode = CType(lvItem.Tag, VeltaLiaTaskNode)
                    ' Each selected task is removed through the node's TaskManager. The list view
                    ' is not changed inside this loop.
                    QtNode.TaskManager.DeleteTask(qtTask)
                Next lvItem
            End If
            ' The list is rebuilt from the node whether the user confirmed or cancelled.
            LoadTasks()
        End If
    End Sub
    Private Sub chkRecursive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRecursive.CheckedChanged
        Me.Recursive = chkRecursive.Checked
        ' Turning recursion on restores the saved width. Turning it off saves the current width
        ' first, because LoadTasks then collapses the column to 0.
        If Me.Recursive = True Then
            colLocation.Width = Me.LocationWidth
        Else
            Me.LocationWidth = colLocation.Width
        End If
        Cursor.Current = Cursors.WaitCursor
        LoadTasks()
        Cursor.Current = Cursors.Default
        EnableDisableItemButtons()
    End Sub
    Private Sub lvTasks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvTasks.SelectedIndexChanged
        ' Pending edits are saved without the True flag, and the result is ignored, so the
        ' selection change goes ahead even if the save fails.
        If uctTaskEditor.ValidateAndSaveTasks(False) = False Then
        End If
        ' Lets queued window messages run before the selection is read.
        DoEvents()
        Dim objTasks As VeltaLiaTaskList = GetSelectedTasks()
        ' For example, two selected tasks give multi-edit mode, but a task plus a note gives
        ' neutral mode, because multi-edit is not offered when any note is selected.
        If objTasks.Count = 0 Then
            uctTaskEditor.SetFormModeNeutral()
        ElseIf objTasks.Count = 1 Then
            uctTaskEditor.SetFormModeEditSingle(objTasks(0), False)
        Else
            If objTasks.ContainsAnyNotes Then
                uctTaskEditor.SetFormModeNeutral()
            Else
                uctTaskEditor.SetFormModeEditMultiple(objTasks, True)
            End If
        End If
        EnableDisableItemButtons()
    End Sub
    Private Sub EnableDisableItemButtons()
        ' The button reads "Delete Items" only when more than one row is selected.
        btnDelete.Text = "Delete Item" & IIf(lvTasks.SelectedIndices.Count > 1, "s", "")
        btnDelete.Enabled = lvTasks.SelectedIndices.Count > 0
        ' Import and reorder are disabled while the recursive view is checked.
        btnImportItems.Enabled = Not chkRecursive.Checked
        btnReorderItems.Enabled = Not chkRecursive.Checked
    End Sub
    Private Function GetSelectedTasks() As VeltaLiaTaskList
        ' Tasks are collected in the order of the selected items collection.
        Dim objReturn As New VeltaLiaTaskList
        For Each lvItem As ListViewItem In lvTasks.SelectedItems
            objReturn.Add(CType(lvItem.Tag, VeltaLiaTaskNode))
        Next lvItem
        Return objReturn
    End Function

#End Region     ' Task Operations

#Region " Edit Form "

    Private Sub SetFormModeNeutral()
        ' The new-note and new-task buttons are enabled in every neutral state.
        btnNewNote.Enabled = True
        btnNewTask.Enabled = True
        EnableDisableItemButtons()
        uctTaskEditor.SetFormModeNeutral()
    End Sub
    Private Sub SetFormModeCreate(ByVal boolIsTask As Boolean)
        uctTaskEditor.SetFormModeCreateNew(QtNode, boolIsTask)
    End Sub
    Private Sub SetFormModeEdit(ByVal qtTask As VeltaLiaTaskNode)
        uctTaskEditor.SetFormModeEditSingle(qtTask, False)
    End Sub
    Private Sub uctTaskEditor_TaskChanged(ByVal sender As Object, ByVal e As Aldenor.Qt.Node.Tasks.VeltaLiaUctTaskEditor.TaskEditorEventArgs) Handles uctTaskEditor.TaskChanged
        ' NoChange only resets the editor. Any other action rebuilds the list, which drops the old
        ' selection.
        If e.ChangeAction = TaskChangedAction.NoChange Then
            SetFormModeNeutral()
        Else
            LoadTasks()

            If e.ChangeAction = TaskChangedAction.UpdatedSingle Then
                ' Make sure the updated is still selected in the list view
                lvTasks.SelectedItems.Clear()
                For Each lvItem As ListViewItem In lvTasks.Items
                    Dim qtListTask As VeltaLiaTaskNode = CType(lvItem.Tag, VeltaLiaTaskNode)
                    ' The match is by object reference against the task carried in the event
                    ' arguments, not by description or display order.
                    If qtListTask Is e.Task Then
                        ' Selecting the row raises SelectedIndexChanged, so the editor goes back
                        ' into single-edit mode for this task.
                        lvItem.Selected = True
                        lvItem.EnsureVisible()
                        Exit For
                    End If
                Next lvItem
            End If
        End If
    End Sub

#End Region     ' Edit Form

#Region " Buttons "

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteTasks()
    End Sub 'btnDelete_Click
    Private Sub btnNewNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewNote.Click
        ' If the current edits fail validation or saving, the editor keeps them and no create mode
        ' starts.
        If uctTaskEditor.ValidateAndSaveTasks(True) = False Then
            ' Validate fields filled in
            Return
        End If
        ' The selection is cleared before create mode is set.
        SetAllSelectedState(lvTasks, False)
        SetFormModeCreate(False)
    End Sub
    Private Sub btnNewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewTask.Click
        ' Same sequence as a new note, except that the True flag asks the editor to create a task.
        If uctTaskEditor.ValidateAndSaveTasks(True) = False Then
            ' Validate fields filled in
            Return
        End If
        SetAllSelectedState(lvTasks, False)
        SetFormModeCreate(True)
    End Sub
    Private Sub btnReorderItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReorderItems.Click
        Dim objForm As New VeltaLiaFormTaskListReorder
        ' The dialog works on this node only. The list is reloaded only when it returns OK, and
        ' the dialog is disposed either way.
        objForm.Initialize(Me.QtNode)
        If objForm.ShowDialog = DialogResult.OK Then
            LoadTasks()
        End If
        objForm.Dispose()
    End Sub
    Private Sub btnImportItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportItems.Click

    End Sub

#End Region     ' Buttons

End Class
End Namespace
