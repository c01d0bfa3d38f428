''' <summary>
''' A dialog for creating or editing a task set, which is a name plus an ordered list of item
''' descriptions. Initialize must run first: it wires the up/down buttons and then either starts a
''' blank set or loads a clone of the given set, so all edits land on the copy in TaskSet while
''' TaskSetOriginal keeps the instance passed in. Each list row carries its task set item in Tag.
''' Add, edit, delete and import change TaskSet and then rebuild every row from it, and swaps made
''' by the up/down buttons are mirrored into TaskSet through a callback. EditingItemMode switches
''' the form between the list and a single-item editing panel, and saving validates the name and
''' closes the dialog with OK, leaving the edited set in TaskSet.
''' </summary>
Public Class VeltaLiaFormTaskListReorder
    Private Const ChecklistImageKey As String = "ChecklistItem"
    ''' <summary>
    ''' Only stored and returned through the QtNode property.
    ''' </summary>
    Private mvarQtNode As Node.Graph.VeltaLiaGraphNode
    Private mvarCurrentProject As Node.Projects.VeltaLiaProject
    Private mvarCreateNewTaskSet As Boolean
    ''' <summary>
    ''' The instance handed to Initialize. SaveTaskSet compares against it by reference so an edited
    ''' set may keep its own name.
    ''' </summary>
    Private mvarTaskSetOriginal As Node.Tasks.VeltaLiaTaskSet
    ''' <summary>
    ''' The working set the form edits: a clone in edit mode, or a new set in create mode.
    ''' </summary>
    Private mvarTaskSet As Node.Tasks.VeltaLiaTaskSet
    Private mvarEditMode As TaskSetEditMode = TaskSetEditMode.None
    ''' <summary>
    ''' True while the item panel is open; EnableDisableControls locks the list and the other
    ''' buttons while it is set.
    ''' </summary>
    Private mvarEditingItemMode As Boolean
    ''' <summary>
    ''' Nothing means the item panel is adding a new item; otherwise this is the row whose Tag item
    ''' will be updated.
    ''' </summary>
    Private mvarItemBeingEdited As ListViewItem

    'Constructor

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Public Methods

    Public Sub Initialize(ByVal taskSet As Node.Tasks.VeltaLiaTaskSet)
        Dim lvCallback As New Aldenor.Windows.Forms.SwListView.SwListViewItemSwapCallback(AddressOf SwListViewItemSwapCallback)

        Aldenor.Windows.Forms.SwListView.MoveItemUpDownSetup(lvItems, Me.btnUp, Me.btnDown, True, lvCallback)
        ' Sorting would reorder rows away from the task set order that the up/down buttons swap,
        ' so it is turned off.
        lvItems.ColumnSortingDisabled = True
        ' Registers the icon under the key that LoadItemsFromTaskSet gives every row.
        Me.lvItems.SmallImageList.Images.Add(VeltaLiaFormTaskListReorder.ChecklistImageKey, My.Resources.Icons.ChecklistItem)

        If taskSet Is Nothing Then
            InitializeNewTaskSet()
        Else
            Me.TaskSetOriginal = taskSet
            ' A clone is loaded so that Cancel leaves the caller's set untouched.
            LoadTaskSet(taskSet.Clone)
        End If
    End Sub

    'Private Methods

    Private Sub EnableDisableControls()
        ' Clears or locks controls depending on EditingItemMode, so the selection and
        ' ItemBeingEdited cannot change while an item is being edited.
        Dim itemIsSelected As Boolean = (Not SelectedItem() Is Nothing)

        Me.btnAdd.Enabled = Not Me.EditingItemMode
        Me.btnEdit.Enabled = (Not Me.EditingItemMode) AndAlso itemIsSelected
        Me.btnDelete.Enabled = (Not Me.EditingItemMode) AndAlso itemIsSelected
        Me.btnImport.Enabled = Not Me.EditingItemMode
        Me.btnExport.Enabled = Not Me.EditingItemMode
        Me.btnCancelTaskSet.Enabled = Not Me.EditingItemMode
        Me.btnSaveTaskSet.Enabled = Not Me.EditingItemMode
        Me.lvItems.Enabled = Not Me.EditingItemMode
        Me.txtSetName.Enabled = Not Me.EditingItemMode
        Me.grpItemEdit.Enabled = Me.EditingItemMode
        ' Leaving item mode empties the description box, so the next Add starts blank.
        If Not EditingItemMode Then
            Me.txtDescription.Text = String.Empty
        End If
    End Sub

    Private Sub InitializeNewTaskSet()
        Me.EditMode = TaskSetEditMode.CreateNew
        ' TaskSet is Nothing while txtSetName is cleared, so the TextChanged handler skips writing
        ' a name; the new set is assigned afterwards.
        Me.TaskSet = Nothing
        Me.btnSaveTaskSet.Visible = True
        Me.btnCancelTaskSet.Text = "Cancel"
        Me.btnSaveTaskSet.Text = "Create Task Set"
        Me.lvItems.Items.Clear()
        Me.EnableDisableControls()
        Me.txtDescription.Clear()
        Me.txtSetName.Clear()
        Me.TaskSet = New Node.Tasks.VeltaLiaTaskSet
        Me.txtSetName.Select()
    End Sub

    Private Sub LoadTaskSet(ByVal qtTaskSet As Node.Tasks.VeltaLiaTaskSet)

        Me.EditMode = TaskSetEditMode.Edit
        Me.TaskSet = qtTaskSet
        ' Setting the text raises TextChanged, which writes the trimmed name back into TaskSet.
        ' That is why TaskSet is assigned on the line before.
        Me.txtSetName.Text = qtTaskSet.SetName
        Me.btnSaveTaskSet.Text = "Update Task Set"
        LoadItemsFromTaskSet()
        Me.EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Rebuilds all rows from TaskSet in its current order, so any selection is lost. Each row's
    ''' Tag holds the item that the swap, edit and delete code casts back.
    ''' </summary>
    Private Sub LoadItemsFromTaskSet()
        Dim ix As ListViewItem
        Dim taskSetItem As VeltaLiaTaskSetItem

        Me.lvItems.Items.Clear()

        For Each taskSetItem In Me.TaskSet
            ix = New ListViewItem(taskSetItem.Description.Value, VeltaLiaFormTaskListReorder.ChecklistImageKey)

            ix.Tag = taskSetItem
            Me.lvItems.Items.Add(ix)
        Next
    End Sub


    Private Sub btnSaveTaskSet_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles btnSaveTaskSet.Click
        ' SaveTaskSet has already shown its message on failure, so the dialog stays open.
        If Not SaveTaskSet() Then
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub btnCancelTaskSet_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles btnCancelTaskSet.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Validates the trimmed name and sets it on TaskSet, returning False after showing a message
    ''' and focusing the name box. It does not add the set to the manager.
    ''' </summary>
    Public Function SaveTaskSet() As Boolean
        Dim newSetName As String
        Dim s As String
        Dim id As Node.Tasks.VeltaLiaTaskSet


        newSetName = Me.txtSetName.Text.Trim

        If newSetName = String.Empty Then
            UI.Application.VeltaLiaMessageBox.ShowMessage("Please specify a Name for the Task Set.")
            Me.txtSetName.Focus()
            Return False
        End If
        ' A non-empty result is the message built from the template for the first forbidden
        ' character found.
        s = Global.Aldenor.Types.SwString.StrContainsBadCharMessage(newSetName, ":=,;'" & Chr(34) & "[]{}|\/", "The Task Set Name cannot contain the character '%c'")
        If s <> String.Empty Then
            UI.Application.VeltaLiaMessageBox.ShowMessage(s)
            Me.txtSetName.Focus()
            Return False
        End If

        ' The lookup runs against the project's manager, which holds the stored sets rather than
        ' the working clone.
        id = Me.CurrentTaskSetManager.TaskSets.FindByTaskSetName(newSetName)
        If Me.EditMode = TaskSetEditMode.CreateNew Then
            If Not id Is Nothing Then
                UI.Application.VeltaLiaMessageBox.ShowMessage("A Task Set with that Name already exists.  Please select a different Name for the Task Set.")
                Me.txtSetName.Focus()
                Return False
            End If

            Me.TaskSet.SetName = newSetName

        Else
            ' A match is allowed only if it is the very set being edited. For example, editing
            ' "Daily" and keeping "Daily" finds TaskSetOriginal and passes, while renaming it to
            ' another set's name fails.
            If (Not id Is Me.TaskSetOriginal) AndAlso Not id Is Nothing Then
                UI.Application.VeltaLiaMessageBox.ShowMessage("A Task Set with that Name already exists.  Please select a different Name for the Task Set.")
                Me.txtSetName.Focus()
                Return False
            End If

            Me.TaskSet.SetName = newSetName
        End If

        Return True
    End Function

    Public Property QtNode() As Node.Graph.VeltaLiaGraphNode
        Get
            Return Me.mvarQtNode
        End Get
        Set(ByVal Value As Node.Graph.VeltaLiaGraphNode)
            Me.mvarQtNode = Value
        End Set
    End Property

    Private Property EditMode() As TaskSetEditMode
        Get
            Return Me.mvarEditMode
        End Get
        Set(ByVal Value As TaskSetEditMode)
            Me.mvarEditMode = Value
        End Set
    End Property


    ''' <summary>
    ''' Read afresh on each use from the global current project.
    ''' </summary>
    Protected ReadOnly Property CurrentTaskSetManager() As VeltaLiaTaskSetManager
        Get
            Return VeltaLiaGlobals.Current.CurrentProject.TaskSetManager
        End Get

    End Property

    Public Property TaskSetOriginal() As Node.Tasks.VeltaLiaTaskSet

        Get
            Return Me.mvarTaskSetOriginal
        End Get
        Set(ByVal Value As Node.Tasks.VeltaLiaTaskSet)
            Me.mvarTaskSetOriginal = Value
        End Set
    End Property
    Public Property TaskSet() As Node.Tasks.VeltaLiaTaskSet

        Get
            Return Me.mvarTaskSet
        End Get
        Set(ByVal Value As Node.Tasks.VeltaLiaTaskSet)
            Me.mvarTaskSet = Value
        End Set
    End Property

    Public Property EditingItemMode() As Boolean
        Get
            Return Me.mvarEditingItemMode
        End Get
        Set(ByVal Value As Boolean)
            Me.mvarEditingItemMode = Value
        End Set
    End Property

    Public Property ItemBeingEdited() As ListViewItem
        Get
            Return Me.mvarItemBeingEdited
        End Get
        Set(ByVal Value As ListViewItem)
            Me.mvarItemBeingEdited = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first selected row, or Nothing when no row is selected.
    ''' </summary>
    Private Function SelectedItem() As ListViewItem
        If lvItems.SelectedIndices.Count = 0 Then
            Return Nothing
        Else
            Return lvItems.SelectedItems(0)
        End If
    End Function

    Private Sub lvItems_SelectedIndexChanged(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) _
                                                Handles lvItems.SelectedIndexChanged
        EnableDisableControls()
    End Sub

    Public Sub SwListViewItemSwapCallback(ByVal lv As System.Windows.Forms.ListView, _
                                          ByVal lviItemWasAbove As System.Windows.Forms.ListViewItem, _
                                          ByVal lviItemWasBelow As System.Windows.Forms.ListViewItem)

        ' Keeps the task set order in step with the rows moved by the up and down buttons; each
        ' row's Tag must hold its VeltaLiaTaskSetItem.
        Me.TaskSet.SwapItems(CType(lviItemWasAbove.Tag, VeltaLiaTaskSetItem), CType(lviItemWasBelow.Tag, VeltaLiaTaskSetItem))
    End Sub

    Private Sub txtSetName_TextChanged(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                    Handles txtSetName.TextChanged
        ' The guard covers the moment in InitializeNewTaskSet when TaskSet is deliberately
        ' Nothing.
        If Not Me.TaskSet Is Nothing Then
            Me.TaskSet.SetName = txtSetName.Text.Trim
        End If
    End Sub


    Private Sub btnAdd_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) _
                        Handles btnAdd.Click
        Me.EditingItemMode = True
        ' A Nothing here tells ValidateSubForm and SaveItem to take the add path.
        Me.ItemBeingEdited = Nothing
        Me.btnSaveItem.Text = "Add"
        EnableDisableControls()
        Me.txtDescription.Focus()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) _
                        Handles btnEdit.Click
        Me.EditingItemMode = True
        ' Safe only because EnableDisableControls enables btnEdit only when a row is selected.
        Me.ItemBeingEdited = lvItems.SelectedItems(0)
        Me.txtDescription.Text = Me.ItemBeingEdited.Text
        Me.btnSaveItem.Text = "Update"
        EnableDisableControls()
        Me.txtDescription.Focus()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) _
                        Handles btnDelete.Click
        Dim dlgRes As DialogResult
        Dim i As VeltaLiaTaskSetItem

        If SelectedItem() Is Nothing Then
            Exit Sub
        End If

        dlgRes = UI.Application.VeltaLiaMessageBox.ShowConfirmMessage( _
                                "Are you sure you want to delete this item?", _
                                 MessageBoxButtons.YesNo, _
                                 MessageBoxIcon.Question)
        If dlgRes = System.Windows.Forms.DialogResult.Yes Then
            ' The row is deselected before removal, and the list is rebuilt so no row still points
            ' at the removed item.
            i = CType(SelectedItem.Tag, VeltaLiaTaskSetItem)
            Me.lvItems.SelectedItems(0).Selected = False
            Me.TaskSet.Remove(i)
            LoadItemsFromTaskSet()
        End If
    End Sub

    Private Sub btnCancelEdit_Click(ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) _
                    Handles btnCancelEdit.Click
        Me.EditingItemMode = False
        EnableDisableControls()
    End Sub

    Private Sub btnSaveItem_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                          Handles btnSaveItem.Click
        SaveItem()
    End Sub
    Private Sub txtDescription_KeyPress(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                     Handles txtDescription.KeyPress
        ' Enter saves just as the Save button does. If validation fails, the panel stays open.
        If e.KeyChar = Chr(Keys.Enter) Then
            SaveItem()
        End If
    End Sub

    ''' <summary>
    ''' Adds a new item or updates the Tag item in place. The update path needs no Add because the
    ''' Tag object is the same instance held in TaskSet. In both cases the rows are rebuilt and the
    ''' panel closes.
    ''' </summary>
    Private Function SaveItem() As Boolean
        Dim ptsi As VeltaLiaTaskSetItem
        Dim tsi As VeltaLiaTaskSetItem

        If Not ValidateSubForm() Then
            Return False
        End If

        If Me.ItemBeingEdited Is Nothing Then
            tsi = New VeltaLiaTaskSetItem
            tsi.Description.Value = Me.txtDescription.Text.Trim
            TaskSet.Add(tsi)
            LoadItemsFromTaskSet()
        Else
            ptsi = CType(Me.ItemBeingEdited.Tag, VeltaLiaTaskSetItem)
            ptsi.Description.Value = Me.txtDescription.Text.Trim
            LoadItemsFromTaskSet()
        End If
        Me.EditingItemMode = False
        EnableDisableControls()
        btnAdd.Focus()
        Return True
    End Function
    ''' <summary>
    ''' Rejects an empty or whitespace-only description and any description already found in
    ''' TaskSet.
    ''' </summary>
    Private Function ValidateSubForm() As Boolean
        Dim ptsi As VeltaLiaTaskSetItem

        If Not Me.txtDescription.Text.Trim = String.Empty Then
            If Me.ItemBeingEdited Is Nothing Then
                If Not Me.TaskSet.FindByDescription(Me.txtDescription.Text) Is Nothing Then
                    UI.Application.VeltaLiaMessageBox.ShowMessage("An Item with that Description already exists")
                    Me.txtDescription.Focus()
                    Return False
                End If
            Else
                ptsi = CType(Me.ItemBeingEdited.Tag, VeltaLiaTaskSetItem)
                ' An edit that only changes letter case skips the duplicate lookup. For example,
                ' "Check oil" changed to "check OIL" compares equal in lower case, so the item is
                ' not reported as duplicating itself.
                If ptsi.Description.Value.ToLower <> Me.txtDescription.Text.Trim.ToLower Then
                    If Not Me.TaskSet.FindByDescription(Me.txtDescription.Text) Is Nothing Then
                        UI.Application.VeltaLiaMessageBox.ShowMessage("An Item with that Description already exists")
                        Me.txtDescription.Focus()
                        Return False
                    End If
                End If
            End If
            Return True
        Else
            UI.Application.VeltaLiaMessageBox.ShowMessage("Please specify a Description for this Item")
            Me.txtDescription.Focus()
            Return False
        End If
    End Function

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim taskSetDir As String
        Dim s As String
        Dim r As String

        ' set up tasks directory and ensure it exists
        taskSetDir = IO.SwFile.ApplicationPathWithTrailingSlash & "Task Sets"
        ' Both import and export default to a "Task Sets" folder under the application path, which
        ' is created if absent.
        IO.SwDirectory.DirectoryEnsureExists(taskSetDir)

        ' Get task file name
        s = IO.SwFile.GetFileOpen(taskSetDir, "Task Set.xml", "Import Task Set", "xml (*.xml)|*.xml", True)
        ' An empty path is treated as no file chosen, and nothing happens.
        If s <> String.Empty Then
            ' Import the selected task set
            r = Me.CurrentTaskSetManager.ImportTaskSet(s, Me.TaskSet)

            ' ImportTaskSet reports failure as message text; an empty string means success, after
            ' which the rows are rebuilt from TaskSet.
            If r <> String.Empty Then
                UI.Application.VeltaLiaMessageBox.ShowMessage("Unable to import Task Set: " & r)
            Else
                UI.Application.VeltaLiaMessageBox.ShowMessage("Task Set Imported.")
                LoadItemsFromTaskSet()
            End If
        End If
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim taskSetDir As String
        Dim s As String
        Dim r As String

        ' set up tasks directory and ensure it exists
        taskSetDir = IO.SwFile.ApplicationPathWithTrailingSlash & "Task Sets"
        IO.SwDirectory.DirectoryEnsureExists(taskSetDir)

        ' Get task file name
        s = IO.SwFile.GetFileSave(taskSetDir, "Task Set.xml", "Export Task Set", "xml (*.xml)|*.xml", ".xml")
        If s <> String.Empty Then
            ' Export the select task
            r = Me.CurrentTaskSetManager.ExportTaskSet(s, Me.TaskSet)

            If r <> String.Empty Then
                UI.Application.VeltaLiaMessageBox.ShowMessage("Unable to export Task Set: " & r)
            Else
                UI.Application.VeltaLiaMessageBox.ShowMessage("Task Set exported to '" & s & "'.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' CreateNew and Edit differ only in the save button text and in how SaveTaskSet treats a name
    ''' that is already taken. None is the default until Initialize chooses one.
    ''' </summary>
    Private Enum TaskSetEditMode
        None
        CreateNew
        Edit
    End Enum

End Class
