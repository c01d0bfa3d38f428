' Shows the current project's task sets in a list view and lets the user add, edit or delete them.
' Initialize must be called after construction: it sets up the icon list and columns, fills the
' list, and sets the button states. Each list item keeps its task set in Tag, which
' SelectedTaskSet reads back. After every change the list is rebuilt from the project's task set
' manager, and the buttons are set again from the selection. Adding and editing both go through a
' modal reorder dialog that hands back a task set.
Imports Aldenor.Qt.Node.Tasks
Imports Aldenor.Qt.UI.Node.Tasks
Imports Aldenor.Qt.UI.Application

Public Class VeltaLiaFormManageTaskSets
    Inherits System.Windows.Forms.Form

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    Public Sub Initialize()

        Dim imlImages As System.Windows.Forms.ImageList

        ' Define the task list ImageList
        imlImages = New System.Windows.Forms.ImageList()
        ' The key "TaskSet" must match the image key that LoadTaskSets gives each item.
        imlImages.Images.Add("TaskSet", My.Resources.Icons.TaskSet)
        lvTaskSets.SmallImageList = imlImages

        'Initialize the listview
        lvTaskSets.FormatSetSortingArrows()
        lvTaskSets.FormatListView(View.Details, True, False)

        ' Populate the task set list
        LoadTaskSets()

        EnableDisableControls()

    End Sub

    ''' <summary>
    ''' Rebuilds the whole list, so any selection is lost; callers follow it with
    ''' EnableDisableControls so Edit and Delete match the empty selection.
    ''' </summary>
    Private Sub LoadTaskSets()
        Dim objTaskSetList As VeltaLiaTaskSetList
        Dim lviTaskSet As ListViewItem
        Dim objTaskSet As VeltaLiaTaskSet

        ' Get this node's taskset list
        objTaskSetList = Me.CurrentTaskSetManager.TaskSets

        ' Clear the listview
        Me.lvTaskSets.Items.Clear()

        ' Add the taskset's to the listview
        For Each objTaskSet In objTaskSetList
            lviTaskSet = New ListViewItem(objTaskSet.SetName, "TaskSet")
            ' Keeping the manager's own object in Tag lets edits and deletes act on that exact
            ' instance, not a copy.
            lviTaskSet.Tag = objTaskSet
            Me.lvTaskSets.Items.Add(lviTaskSet)
        Next


        lvTaskSets.SortByColumn(0)
    End Sub

    Protected ReadOnly Property SelectedTaskSet() As VeltaLiaTaskSet
        Get
            If Me.lvTaskSets.SelectedItems.Count > 0 Then
                ' With several items selected, only the first one is used.
                Return CType(Me.lvTaskSets.SelectedItems(0).Tag, VeltaLiaTaskSet)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Protected ReadOnly Property CurrentTaskSetManager() As VeltaLiaTaskSetManager
        Get
            ' Read again on each access, so it always follows whichever project is current at that
            ' moment.
            Return VeltaLiaGlobals.Current.CurrentProject.TaskSetManager
        End Get
    End Property

    Private Sub lvTaskSets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvTaskSets.SelectedIndexChanged
        EnableDisableControls()
    End Sub

    Private Sub EnableDisableControls()

        Dim blnItemsSelected As Boolean

        blnItemsSelected = (Me.SelectedTaskSet IsNot Nothing)

        ' Enable or disable the Add and Edit buttons
        Me.btnAddTaskSet.Enabled = True
        ' Edit and Delete need a selected task set, while Add is always available.
        Me.btnEditTaskSet.Enabled = blnItemsSelected

        ' Enable or disable the Delete buttons
        Me.btnDeleteTaskSet.Enabled = blnItemsSelected


    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnAddTaskSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTaskSet.Click

        Dim dlg As VeltaLiaFormTaskListReorder

        dlg = New VeltaLiaFormTaskListReorder()

        ' Passing Nothing makes the dialog start a new task set; the edit handler passes the
        ' selected one instead.
        dlg.Initialize(Nothing)

        If dlg.ShowDialog() = DialogResult.OK Then

            Me.CurrentTaskSetManager.TaskSets.Add(dlg.TaskSet)

            LoadTaskSets()


        End If

        ' ShowDialog does not dispose the form, so it is released here whatever the result.
        dlg.Dispose()

        EnableDisableControls()
    End Sub

    Private Sub btnEditTaskSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditTaskSet.Click

        Dim dlg As VeltaLiaFormTaskListReorder

        dlg = New VeltaLiaFormTaskListReorder()

        dlg.Initialize(Me.SelectedTaskSet)

        If dlg.ShowDialog() = DialogResult.OK Then

            ' Copies the dialog's result into the existing instance, so the object stays in the
            ' manager's list. The selection is read before LoadTaskSets clears it.
            Me.SelectedTaskSet.CopyFrom(dlg.TaskSet)

            LoadTaskSets()


        End If

        dlg.Dispose()

        EnableDisableControls()

    End Sub

    Private Sub btnDeleteTaskSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteTaskSet.Click

        Dim dResult As DialogResult

        dResult = VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete the Task Set '" + Me.SelectedTaskSet.SetName + "'?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If dResult = DialogResult.Yes Then
            ' The selection must be read before LoadTaskSets runs, because clearing the list makes
            ' SelectedTaskSet return Nothing.
            Me.CurrentTaskSetManager.TaskSets.Remove(Me.SelectedTaskSet)
            LoadTaskSets()
            EnableDisableControls()
        End If

    End Sub

    Dim mvarTaskSetEditorActive As Boolean = False

    ''' <summary>
    ''' Reloads the list, clears the editor-active flag, and then sets the buttons again from the
    ''' now empty selection.
    ''' </summary>
    Private Sub uctTaskSetEditor_TaskSetEditingComplete(ByVal sender As System.Object, ByVal e As System.EventArgs)

        LoadTaskSets()
        mvarTaskSetEditorActive = False
        EnableDisableControls()

    End Sub

    Private Sub VeltaLiaFormManageTaskSets_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

End Class
