' Lists a graph node's notes and tasks in a list view and passes the selected rows to an embedded
' task editor for viewing, editing, creating and deleting. LoadPageFromNode binds the editor to
' the node, then LoadTasks rebuilds the list from the node's task dictionary, including deeper
' locations when the recursive box is checked. Changing the selection first saves pending editor
' changes, then puts the editor in neutral, single-edit or multi-edit mode. The editor's
' TaskChanged event triggers a reload, and the page's validate, dirty and save hooks all defer to
' the editor. Column widths are read from the application ini file on load and written back when
' the page hides.
Imports Aldenor.Qt.Node.Tasks
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Namespace UI.Node
Public Class VeltaLiaTabPageUctTasks
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    Public Sub New()
        InitializeComponent()
        uctTaskEditor.Initialize()
        SetFormModeNeutral()

        ' These keys must match the ImageKey strings that LoadTasks assigns to each row.
        lvTasks.SmallImageList.Images.Add("Note", My.Resources.Icons.Note)
        lvTasks.SmallImageList.Images.Add("TaskOpen", My.Resources.Icons.TaskOpen)
        lvTasks.SmallImageList.Images.Add("TaskClosed", My.Resources.Icons.TaskClosed)
        lvTasks.SmallImageList.Images.Add("ChecklistItem", My.Resources.Icons.ChecklistItem)
        lvTasks.SmallImageList.Images.Add("ChecklistItemComplete", My.Resources.Icons.ChecklistItemComplete)

        lvTasks.FormatSetSortingArrows()
        lvTasks.FormatListView(View.Details, True, True)
        lvTasks.HideSelection = False
    End Sub

    Overloads Property QtNode() As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode
        Get
            Return MyBase.QtNode
        End Get
        Set(ByVal Value As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode)
            MyBase.QtNode = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to PopulateTaskDictionary to choose whether tasks beyond this node are gathered, and
    ''' it decides whether the Location column is shown.
    ''' </summary>
    Dim mvarRecursive As Boolean = False
    Public Property Recursive() As Boolean
        Get
            Return mvarRecursive
        End Get
        Set(ByVal value As Boolean)
            mvarRecursive = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the Location column width while that column is collapsed to zero, so checking the
    ''' recursive box can restore it. The default is 100.
    ''' </summary>
    Dim mvarLocationWidth As Integer = 100
    Public Property LocationWidth() As Integer
        Get
            Return mvarLocationWidth
        End Get
        Set(ByVal value As Integer)
            mvarLocationWidth = value
        End Set
    End Property

    Public Overrides Function LoadPageFromNode() As String
        ' Unchecking raises CheckedChanged only if the box was checked, and that handler already
        ' reloads once before the LoadTasks call below.
        chkRecursive.Checked = False
        uctTaskEditor.CurrentQtNode = QtNode
        SwListView.LoadColumnWidthsFromIniFile(Me.ParentForm, lvTasks, VeltaLiaGlobals.Current.IniFile, 100)
        Return LoadTasks()
    End Function

    Private Function LoadTasks() As String
        ' An empty string means success, the same convention SavePageToNode uses when it returns
        ' an error message.
        If QtNode Is Nothing Then Return String.Empty
        lvTasks.Items.Clear()
        SetFormModeNeutral()
        ' A non-recursive view shows only this node, so the Location column is collapsed rather
        ' than removed.
        If Not Recursive Then colLocation.Width = 0

        Dim taskDictionary As New Dictionary(Of String, VeltaLiaTaskList)
        ' Each dictionary key becomes the second column, the Location, of every row built from
        ' that key's list.
        QtNode.PopulateTaskDictionary(mvarRecursive, "", taskDictionary)

        Dim items As New Specialized.StringCollection
        For Each key As String In taskDictionary.Keys
            Dim taskList As VeltaLiaTaskList = taskDictionary.Item(key)
            For Each qtTask As VeltaLiaTaskNode In taskList
                ' Tasks whose synch status is Deleted are left out of the list entirely.
                If Not qtTask.TaskStatus.Value = VeltaLiaTaskSynchStatus.Deleted Then
                    Dim lvi As New ListViewItem(qtTask.Description.Value)
                    lvi.Name = qtTask.Description.Value
                    items.Add(lvi.Name)
                    lvi.SubItems.Add(key)
                    If qtTask.IsTask.Value Then
                        lvi.SubItems.Add(qtTask.Status.Value)
                        Select Case CType(qtTask.Priority.Value, VeltaLiaTaskPriority)
                            Case VeltaLiaTaskPriority.Low : lvi.SubItems.Add("Low")
                            Case VeltaLiaTaskPriority.Medium : lvi.SubItems.Add("Medium")
                            Case VeltaLiaTaskPriority.High : lvi.SubItems.Add("High")
                        End Select
                        lvi.SubItems.Add(qtTask.AssignedToDisplayText(VeltaLiaTaskNode.AssignedToDisplayTextOptions.None))
                        ' An empty due date shows as a blank cell instead of a formatted date.
                        If SwDate.IsEmptyDate(qtTask.DueDate.Value) Then lvi.SubItems.Add("") Else lvi.SubItems.Add(qtTask.DueDate.Value.ToShortDateString)

                        If qtTask.IsChecklistTask.Value Then
                            If qtTask.IsComplete.Value Then lvi.ImageKey = "ChecklistItemComplete" Else lvi.ImageKey = "ChecklistItem"
                        Else
                            If qtTask.IsComplete.Value Then lvi.ImageKey = "TaskClosed" Else lvi.ImageKey = "TaskOpen"
                        End If
                        ' The row's check box mirrors completion, alongside the open/closed or
                        ' checklist icon chosen above.
                        lvi.Checked = qtTask.IsComplete.Value
                    Else
                        ' Notes get four blank cells so that each row has the same number of
                        ' subitems as a task row.
                        lvi.ImageKey = "Note"
                        lvi.SubItems.Add("")
                        lvi.SubItems.Add("")
                        lvi.SubItems.Add("")
                        lvi.SubItems.Add("")
                    End If
                    ' The task node stored in Tag is what GetSelectedTasks and DeleteTasks read
                    ' back.
                    lvi.Tag = qtTask
                    lvTasks.Items.Add(lvi)
                End If
            Next
        Next

        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return uctTaskEditor.ValidateForm(True)
    End Function

    Public Overrides Function IsPageDirty() As Boolean
        Return uctTaskEditor.IsDirty
    End Function

    Public Overrides Function ConfirmSave() As Boolean
        Return True
    End Function

    Public Overrides Function SavePageToNode() As String
        If Not uctTaskEditor.SaveTasks(True) Then
            Return "Unable to Save Task(s)"
        End If
        Return String.Empty
    End Function

    Public Overrides Sub HideControl()
        ' This pairs with LoadColumnWidthsFromIniFile in LoadPageFromNode, so widths the user sets
        ' persist between openings.
        SwListView.SaveColumnWidthsToIniFile(Me.ParentForm, lvTasks, VeltaLiaGlobals.Current.IniFile)
    End Sub

    Private Sub lvTasks_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvTasks.KeyDown
        If e.KeyCode = Keys.Delete Then DeleteTasks()
    End Sub

    Public Sub DeleteTasks()
        If lvTasks.SelectedItems.Count > 0 Then
            Dim sz As String = String.Empty
            ' For example, one selected row asks about "this item?" and three ask about "these
            ' items?".
            If lvTasks.SelectedItems.Count = 1 Then sz = "this item?" Else sz = "these items?"
            Dim response As DialogResult = Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete " & sz, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If response = DialogResult.OK Then
                For Each Item As ListViewItem In lvTasks.SelectedItems
                    Dim qtTask As VeltaLiaTaskNode = Item.Tag
                    QtNode.TaskManager.DeleteTask(qtTask)
                Next
            End If
            ' The list is rebuilt even after Cancel, which clears the selection and returns the
            ' editor to neutral mode.
            LoadTasks()
        End If
    End Sub

    Private Sub chkRecursive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRecursive.CheckedChanged
        Recursive = chkRecursive.Checked
        If Recursive Then
            ' Restores the width remembered when the column was last hidden.
            colLocation.Width = LocationWidth
        Else
            ' The current width is captured here because the LoadTasks call below sets it to zero.
            LocationWidth = colLocation.Width
        End If
        Cursor.Current = Cursors.WaitCursor()
        LoadTasks()
        Cursor.Current = Cursors.Default()
    End Sub

    Private Sub lvTasks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvTasks.SelectedIndexChanged
        ' Pending edits to the previously selected tasks are saved before the editor is rebound.
        ' The result is ignored, so the selection switch goes ahead even if saving fails.
        If Not uctTaskEditor.ValidateAndSaveTasks(False) Then
        End If
        SwForm.DoEvents()

        Dim qtTaskList As VeltaLiaTaskList = GetSelectedTasks()
        If qtTaskList.Count = 0 Then
            uctTaskEditor.SetFormModeNeutral()
        ElseIf qtTaskList.Count = 1 Then
            uctTaskEditor.SetFormModeEditSingle(qtTaskList.Item(0), False)
        Else
            ' A multi-row selection goes to multi-edit only when every row is a task. Any note in
            ' the selection leaves the editor neutral.
            If qtTaskList.ContainsAnyNotes Then
                uctTaskEditor.SetFormModeNeutral()
            Else
                uctTaskEditor.SetFormModeEditMultiple(qtTaskList, True)
            End If
        End If
        EnableDisableItemButtons()
    End Sub

    Private Sub EnableDisableItemButtons()
        ' With two rows selected the button reads "Delete Items", with one it reads "Delete Item",
        ' and with none it is disabled.
        btnDelete.Text = "Delete Item" & SwString.IIf(lvTasks.SelectedIndices.Count > 1, "s", "")
        btnDelete.Enabled = lvTasks.SelectedIndices.Count > 0
    End Sub

    Private Function GetSelectedTasks() As VeltaLiaTaskList
        Dim qtTasks As New VeltaLiaTaskList
        For Each Item As ListViewItem In lvTasks.SelectedItems
            qtTasks.Add(CType(Item.Tag, VeltaLiaTaskNode))
        Next
        Return qtTasks
    End Function

    Private Sub SetFormModeNeutral()
        btnNewNote.Enabled = True
        btnNewTask.Enabled = True
        EnableDisableItemButtons()
        uctTaskEditor.SetFormModeNeutral()
    End Sub

    ''' <summary>
    ''' The page's node becomes the owner of the new note or task.
    ''' </summary>
    Private Sub SetFormModeCreate(ByVal boolIsTask As Boolean)
        uctTaskEditor.SetFormModeCreateNew(QtNode, boolIsTask)
    End Sub

    Private Sub SetFormModeEdit(ByVal qtTask As VeltaLiaTaskNode)
        uctTaskEditor.SetFormModeEditSingle(qtTask, False)
    End Sub

    ''' <summary>
    ''' NoChange only resets the buttons and editor. Any other action rebuilds the list so it
    ''' reflects the saved data.
    ''' </summary>
    Private Sub uctTaskEditor_TaskChanged(ByVal sender As Object, ByVal e As VeltaLiaUctTaskEditor.TaskEditorEventArgs) Handles uctTaskEditor.TaskChanged
        If e.ChangeAction = VeltaLiaUctTaskEditor.TaskChangedAction.NoChange Then
            SetFormModeNeutral()
        Else
            LoadTasks()
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DeleteTasks()
    End Sub

    Private Sub btnNewNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewNote.Click
        ' If the current edits fail validation or saving, creation is abandoned so those edits
        ' stay in the editor.
        If Not uctTaskEditor.ValidateAndSaveTasks(True) Then Exit Sub
        ' Clearing the selection raises SelectedIndexChanged, which sets the editor to neutral.
        ' That is why create mode must be set after this line and not before it.
        SwListView.SetAllSelectedState(lvTasks, False)
        SetFormModeCreate(False)
    End Sub

    Private Sub btnNewTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewTask.Click
        If Not uctTaskEditor.ValidateAndSaveTasks(True) Then Exit Sub
        SwListView.SetAllSelectedState(lvTasks, False)
        SetFormModeCreate(True)
    End Sub
End Class
End Namespace
