' Shows a node's tasks in a list so the user can reorder them, and writes the new order back on
' OK. Initialize must run first: it stores the node, wires the up/down buttons and fills the list.
' Each list item carries its task node in Tag, and SaveTaskList reads those nodes back in list
' order. Cancel closes without saving.
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Windows.Forms
Imports Aldenor.Windows.Forms.SwListView

Namespace Node.Tasks
Public Class VeltaLiaFormTaskListReorder
    Const ChecklistImageKey = "ChecklistItem"

    Private mvarQtNode As VeltaLiaGraphNode

    Public Sub Initialize(ByVal graphNode As VeltaLiaGraphNode)
        QtNode = graphNode

        'Setup the Up And Down Arrows To Switch Items
        Dim MIUDCallBack As New SwListViewItemSwapCallback(AddressOf SwListViewItemSwapCallback)
        MoveItemUpDownSetup(lvItems, btnUp, btnDown, True, MIUDCallBack)

        'Setup listview
        lvItems.ColumnSortingDisabled = True
        ' The key must match the one LoadTaskList passes to each ListViewItem, or the items show
        ' no icon.
        lvItems.SmallImageList.Images.Add(ChecklistImageKey, My.Resources.Icons.ChecklistItem)

        LoadTaskList()
    End Sub

    Private Sub LoadTaskList()
        'Sort the Task List
        Dim taskList As VeltaLiaTaskList = QtNode.TaskManager.GetTaskList.Clone
        ' Sorting the copy makes the list open in the stored display order.
        taskList.SortByDisplayOrder()

        For Each qtTaskNode As VeltaLiaTaskNode In taskList
            Dim lvi As New ListViewItem(qtTaskNode.Description.Value, ChecklistImageKey)
            lvi.Tag = qtTaskNode
            lvItems.Items.Add(lvi)
        Next
    End Sub

    Private Sub SaveTaskList()
        ' Display orders are 1-based list positions: the third row gets 3.
        Dim index As Integer = 0
        For Each lvi As ListViewItem In lvItems.Items
            Dim tn As VeltaLiaTaskNode = lvi.Tag
            index += 1
            ' Timestamps change only for moved tasks; a task going from 5 to 3 is stamped, one
            ' staying at 2 is not.
            If tn.DisplayOrder.Value <> index Then
                tn.LastUpdated.Value = Date.Now
                tn.LastModifiedDate.Value = Date.Now
            End If
            tn.DisplayOrder.Value = index
        Next
        QtNode.TaskManager.SaveTaskList()
    End Sub

    Public Property QtNode() As VeltaLiaGraphNode
        Get
            Return mvarQtNode
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            mvarQtNode = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SaveTaskList()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnReverse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReverse.Click
        ' Pushing A, B, C and popping them gives C, B, A.
        Dim lvis As New Stack(Of ListViewItem)

        'Add all the items to a stack
        For Each lvi As ListViewItem In lvItems.Items
            lvis.Push(lvi)
        Next

        'Clear the listview
        lvItems.Items.Clear()

        'Start popping things off the stack, adding them to the listview
        Do While lvis.Count > 0
            ' Items are re-added only after Clear, because an item cannot be added while it still
            ' belongs to the list.
            lvItems.Items.Add(lvis.Pop)
        Loop
    End Sub

    Private Function SelectedItem() As ListViewItem
        ' Returns Nothing with no selection, otherwise only the first selected item.
        If lvItems.SelectedIndices.Count = 0 Then Return Nothing
        Return lvItems.SelectedItems.Item(0)
    End Function

    Public Sub SwListViewItemSwapCallback(ByVal lv As ListView, ByVal lviItemWasAbove As ListViewItem, ByVal lviItemWasBelow As ListViewItem)
    End Sub
End Class
End Namespace
