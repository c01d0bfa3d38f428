Imports Aldenor.Qt.Node.Tasks
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.PropertyTabs

Namespace UI.Node.Devices
Public Class VeltaLiaTabPageUctDeviceChecklist
    Inherits VeltaLiaPropertyPageUserControl

    Private Const ChecklistImageKey As String = "ChecklistItem"

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        'work around for 2008 designer bug for usercontrols in visual inheritance projects
        Me.lvChecklist.SmallImageList.Images.Add(ChecklistImageKey, My.Resources.Icons.ChecklistItem)
    End Sub

    Public Property QtNode() As VeltaLiaDeviceNode
        Get
            Return CType(MyBase.QtNode, VeltaLiaDeviceNode)
        End Get
        Set(ByVal Value As VeltaLiaDeviceNode)
            MyBase.QtNode = Value
        End Set
    End Property

    Public Overrides Function IsPageDirty() As Boolean
        ' Always reports changes, so every save walks the whole list.
        Return True
    End Function

    ''' <summary>
    ''' Checked items mark their matching task complete or create a completed one. Unchecked items
    ''' delete their matching task. Always returns an empty string.
    ''' </summary>
    Public Overrides Function SavePageToNode() As String
        Dim qStr As String = String.Empty
        ' Tasks are matched by list item text, so items with the same text act on the same task.
        For Each listItem As ListViewItem In Me.lvChecklist.Items
            'Find the task
            Dim taskItem As VeltaLiaTaskNode = Me.QtNode.TaskManager.FindTaskByName(listItem.Text, False)
            If listItem.Checked Then
                If taskItem IsNot Nothing Then
                    'set it as complete
                    taskItem.IsComplete.Value = True
                Else
                    'Create new SwTask object and set its fields as per the list item
                    taskItem = Me.QtNode.TaskManager.CreateTask()
                    With taskItem
                        .Description.Value = listItem.Text
                        .IsComplete.Value = True
                        .CompletionDate.Value = Date.Now
                        .IsTask.Value = True
                        .Priority.Value = 1
                        .DueDate.Value = DateTime.Now
                    End With
                End If
            Else
                'delete the task from the list
                If taskItem IsNot Nothing Then
                    Me.QtNode.TaskManager.DeleteTask(taskItem)
                End If
            End If
        Next
        ' Changes from the loop are persisted only by this single save.
        Me.QtNode.TaskManager.SaveTaskList()
        SavePageToNode = qStr
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SwForm.HourglassOn(Me.ParentForm)
        SavePageToNode()
        SwForm.HourglassOff(Me.ParentForm)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Reloading discards check changes that were not saved.
        LoadPageFromNode()
    End Sub
End Class
End Namespace
