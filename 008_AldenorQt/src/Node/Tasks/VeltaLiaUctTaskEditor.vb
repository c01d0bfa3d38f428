' Provides a user control for creating or editing a single task or note, or for changing several
' tasks at once. Callers switch it between neutral, create, single-edit and multi-edit modes with
' the SetFormMode methods. Each of these loads the controls while IgnoreChangeEvents is set and
' then clears the dirty markers. The change handlers compare what the user enters with CurrentTask
' and show a changed label for each field that differs; IsDirty reads those labels, and saving
' writes only the marked or non-blank values. SaveTasks validates the form, writes the values into
' task nodes, saves the task list of each owning node, raises TaskChanged for each task and
' returns the form to neutral.
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Data
Imports Aldenor.Qt.Node.Graph

Namespace Node.Tasks
Public Class VeltaLiaUctTaskEditor
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised after a successful save with the task, its parent node and the kind of change; a
    ''' multi-edit save raises it once for each task in the list.
    ''' </summary>
    Public Event TaskChanged(ByVal sender As Object, ByVal e As TaskEditorEventArgs)
    Public Enum TaskChangedAction
        Created
        UpdatedSingle
        UpdatedMultiple
        NoChange
    End Enum
    ''' <summary>
    ''' Event payload; QtNode is always filled from the task's ParentNode by OnTaskChanged rather
    ''' than passed separately by the caller.
    ''' </summary>
    Public Class TaskEditorEventArgs
        Public Task As VeltaLiaTaskNode
        Public QtNode As VeltaLiaGraphNode
        Public ChangeAction As TaskChangedAction
        Public Sub New(ByVal qtTask As VeltaLiaTaskNode, ByVal qtn As VeltaLiaGraphNode, ByVal action As TaskChangedAction)
            Task = qtTask
            QtNode = qtn
            ChangeAction = action
        End Sub
    End Class
    ''' <summary>
    ''' A Nothing task suppresses the event entirely, so callers can end editing without notifying
    ''' any listener.
    ''' </summary>
    Private Sub OnTaskChanged(ByVal qtTask As VeltaLiaTaskNode, ByVal action As TaskChangedAction)
        If qtTask Is Nothing Then
            Exit Sub
        End If

        RaiseEvent TaskChanged(Me, New TaskEditorEventArgs(qtTask, qtTask.ParentNode, action))
    End Sub
#Region " Public Methods "
    ''' <summary>
    ''' Call before first use: it fills the user list and leaves the form disabled until one of the
    ''' SetFormMode methods enables it.
    ''' </summary>
    Public Sub Initialize()
        ' Populates Assigned To and puts form into neutral mode (disabled)
        Me.PopulateAssignedTo()
        Me.SetFormModeNeutral()
    End Sub
#End Region
#Region " Form Display "
    ''      PURPOSE: To Populate Combobox with Users
    Protected Sub PopulateAssignedTo()
        Dim us As VeltaLiaUserNode

        ' Clearing first lets this run again without adding users twice.
        cbxAssignedTo.Items.Clear()
        For Each us In VeltaLiaGlobals.Current.UserList
            ' Each item shows the user's display name but carries a value text made of a fixed
            ' prefix plus the UserId; GetAssignedToValue returns that value text, so AssignedTo
            ' stores it rather than the name.
            cbxAssignedTo.Items.Add( _
              New SwListBoxItem(us.GetDisplayName(), "_~UserId:" & us.UserId.ToString()))
        Next
        cbxAssignedTo.Sorted = True
    End Sub
    ''      PURPOSE: Populates Static Values into Combobox
    Protected Sub PopulateStatusCombobox(ByVal boolIncludeBlank As Boolean)
        ' the empty status will only be loaded when we get to the edit 
        ' multiple part, and we want to leave the status column alone
        If cbxStatus.Items.Count = 0 Then
            ' The blank first entry exists only for multi-edit; SaveFormValuesToTaskNode treats a
            ' blank status as keeping each task's own status.
            If boolIncludeBlank Then
                cbxStatus.Items.Add(String.Empty)
            End If
            cbxStatus.Items.Add("Not Started")
            cbxStatus.Items.Add("In Progress")
            cbxStatus.Items.Add("On Hold")
            cbxStatus.Items.Add("Waiting On Someone")
            cbxStatus.Items.Add("Complete")
        Else
            ' if move away from or to edit multiple, will need to 
            ' add or remove the empty status
            If boolIncludeBlank AndAlso cbxStatus.Items(0).ToString() <> String.Empty Then
                cbxStatus.Items.Insert(0, String.Empty)
            ElseIf Not boolIncludeBlank AndAlso cbxStatus.Items(0).ToString() = String.Empty Then
                cbxStatus.Items.RemoveAt(0)
            End If
        End If
        ' Selects the first entry, which is the blank in multi-edit and Not Started otherwise;
        ' callers that load a task overwrite this selection afterwards.
        cbxStatus.SelectedIndex = 0
    End Sub
#End Region
#Region " State Change Handlers "
    ''      PURPOSE: 	UI Button Click Handlers
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveTasks(True)
    End Sub
    ''      PURPOSE: 	UI Button Click Handlers
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' OnTaskChanged ignores a Nothing task, so cancel raises no TaskChanged event and only
        ' discards the input by returning to neutral.
        OnTaskChanged(Nothing, TaskChangedAction.NoChange)
        SetFormModeNeutral()
    End Sub
#End Region
#Region " State Variables "
    Private mvarCurrentQtNode As VeltaLiaGraphNode
    Private mvarEditorMode As TaskEditorMode
    Private mvarCurrentTask As VeltaLiaTaskNode
    Private mvarCurrentTaskList As VeltaLiaTaskList
    Private mvarDirtyString As String = "•"
    Private mvarDirtyColor As Color = Color.Blue
    ''' <summary>
    ''' While this is True every change handler returns at once; the load routines set it so that
    ''' filling controls does not show changed markers or enable Save.
    ''' </summary>
    Private mvarIgnoreChangeEvents As Boolean
    Public Enum TaskEditorMode
        Neutral
        CreateNew
        EditSingle
        EditMultiple
    End Enum
    Public Property Mode() As TaskEditorMode
        Get
            Return mvarEditorMode
        End Get
        Set(ByVal value As TaskEditorMode)
            mvarEditorMode = value
        End Set
    End Property
    Public Property CurrentQtNode() As VeltaLiaGraphNode
        Get
            Return mvarCurrentQtNode
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            mvarCurrentQtNode = value
        End Set
    End Property
    Public Property CurrentTask() As VeltaLiaTaskNode
        Get
            Return mvarCurrentTask
        End Get
        Set(ByVal value As VeltaLiaTaskNode)
            mvarCurrentTask = value
        End Set
    End Property
    Public Property CurrentTaskList() As VeltaLiaTaskList
        Get
            Return mvarCurrentTaskList
        End Get
        Set(ByVal value As VeltaLiaTaskList)
            mvarCurrentTaskList = value
        End Set
    End Property
    ''' <summary>
    ''' Neutral counts as zero, and create or single edit counts as one; multi-edit reads the list
    ''' count, so CurrentTaskList must be set, as SetFormModeEditMultiple does.
    ''' </summary>
    Public ReadOnly Property CurrentTaskCount() As Integer
        Get
            Select Case Mode
                Case TaskEditorMode.Neutral
                    Return 0
                Case TaskEditorMode.CreateNew, TaskEditorMode.EditSingle
                    Return 1
                Case TaskEditorMode.EditMultiple
                    Return Me.CurrentTaskList.Count
            End Select
        End Get
    End Property
    Public Property IgnoreChangeEvents() As Boolean
        Get
            Return mvarIgnoreChangeEvents
        End Get
        Set(ByVal value As Boolean)
            mvarIgnoreChangeEvents = value
        End Set
    End Property
#End Region
#Region " Form Control Data "
    ''' <summary>
    ''' Dirty state lives only in the visibility of the changed labels for each field, so there is
    ''' no separate flag to keep in step; neutral mode always reports clean.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            Select Case Mode
                Case TaskEditorMode.CreateNew, _
                     TaskEditorMode.EditSingle, _
                     TaskEditorMode.EditMultiple
                    If lblIsTaskChanged.Visible Then
                        Return True
                    ElseIf lblDescriptionChanged.Visible Then
                        Return True
                    ElseIf lblNoteChanged.Visible Then
                        Return True
                    ElseIf lblAssignedToChanged.Visible Then
                        Return True
                    ElseIf lblStatusChanged.Visible Then
                        Return True
                    ElseIf lblPriorityChanged.Visible Then
                        Return True
                    ElseIf lblDueDateChanged.Visible Then
                        Return True
                    Else
                        Return False
                    End If
                Case Else
                    Return False
            End Select
        End Get
        Set(ByVal value As Boolean)
            ' Assigning True has no effect; the setter only supports clearing, which hides every
            ' marker.
            If value = False Then
                lblIsTaskChanged.Visible = False
                lblDescriptionChanged.Visible = False
                lblNoteChanged.Visible = False
                lblAssignedToChanged.Visible = False
                lblStatusChanged.Visible = False
                lblPriorityChanged.Visible = False
                lblDueDateChanged.Visible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Maps the radio buttons to 1 for low, 2 for medium and 3 for high, the same numbers
    ''' SetFormControlValues and the priority handlers read back.
    ''' </summary>
    Protected Function GetPriority() As Integer
        If optPriorityLow.Checked Then
            Return 1
        ElseIf optPriorityMedium.Checked Then
            Return 2
        ElseIf optPriorityHigh.Checked Then
            Return 3
        Else
            ' blank out the priority
            Return 0
        End If
    End Function
    Private Function GetAssignedToValue() As String
        Dim boxAssignedTo As SwListBoxItem

        ' The cast yields Nothing when no list item is selected, and then the text typed in the
        ' box is returned instead of a value text.
        boxAssignedTo = CType(cbxAssignedTo.SelectedItem, SwListBoxItem)

        If boxAssignedTo IsNot Nothing Then
            Return boxAssignedTo.ValueText
        Else
            Return cbxAssignedTo.Text
        End If
    End Function
#End Region
#Region " Form Mode Change "
    ''' <summary>
    ''' Besides showing or hiding the inputs that only tasks use, this always hides their four
    ''' changed markers, so after switching between task and note those fields count as unchanged
    ''' until they are edited again.
    ''' </summary>
    Private Sub ShowTaskInputs(ByVal boolIsTask As Boolean)
        lblStatus.Visible = boolIsTask
        cbxStatus.Visible = boolIsTask
        lblStatusChanged.Visible = False
        lblPriority.Visible = boolIsTask
        lblPriorityChanged.Visible = False
        optPriorityHigh.Visible = boolIsTask
        optPriorityLow.Visible = boolIsTask
        optPriorityMedium.Visible = boolIsTask
        lblAssignedTo.Visible = boolIsTask
        cbxAssignedTo.Visible = boolIsTask
        lblAssignedToChanged.Visible = False
        lblDueDate.Visible = boolIsTask
        dtpDueDate.Visible = boolIsTask
        lblDueDateChanged.Visible = False
    End Sub
    Private Sub ResetInputs()
        Me.IgnoreChangeEvents = True

        txtDescription.Clear()
        txtNote.Clear()
        optPriorityLow.Checked = False
        optPriorityMedium.Checked = False
        optPriorityHigh.Checked = False
        ' Passing whether the mode is multi-edit keeps the blank status entry only there, so
        ' callers must set Mode before calling this.
        Me.PopulateStatusCombobox(Mode = TaskEditorMode.EditMultiple)
        cbxStatus.SelectedIndex = 0
        cbxAssignedTo.Text = String.Empty
        dtpDueDate.Checked = False
        dtpDueDate.Value = Date.Today

        ' Save starts disabled; the handlers only ever turn it on, because each one ORs its dirty
        ' result into the current state.
        btnSave.Enabled = False
        Me.IgnoreChangeEvents = False
    End Sub
    Private Sub SetFormControlValues(ByVal qtTask As VeltaLiaTaskNode)
        If qtTask Is Nothing Then
            ' on delete multiple - resets form back to 0 values
            ' Multiple save call will reset to netural before
            ' this would happen
            ResetInputs()
        Else
            Me.IgnoreChangeEvents = True
            ' do not change this to a merged value
            ' because it needs to compare to the form value 
            ' at time of save - not worry about in this
            ' loading bit
            txtDescription.Text = qtTask.Description.Value
            txtNote.Text = qtTask.Note.Value

            If qtTask.IsTask.Value Then
                ' If the stored value text matches no list item, the raw value is shown as text,
                ' so a free-typed assignment survives a reload.
                If SwComboBox.SetValueText(cbxAssignedTo, qtTask.AssignedTo.Value) = False Then
                    cbxAssignedTo.Text = qtTask.AssignedTo.Value
                End If
                ' Values other than 0 to 3 leave the radio buttons as they were.
                Select Case qtTask.Priority.Value
                    Case 0
                        optPriorityLow.Checked = False
                        optPriorityMedium.Checked = False
                        optPriorityHigh.Checked = False
                    Case 1
                        optPriorityLow.Checked = True
                    Case 2
                        optPriorityMedium.Checked = True
                    Case 3
                        optPriorityHigh.Checked = True
                End Select
                ' The status list is rebuilt for the current mode first, so that the stored status
                ' text can be selected.
                Me.PopulateStatusCombobox(Mode = TaskEditorMode.EditMultiple)
                cbxStatus.SelectedItem = qtTask.Status.Value

                ' An empty stored date leaves the picker unchecked; SaveFormValuesToTaskNode
                ' writes an unchecked picker back as the empty date only if the due-date marker
                ' shows.
                If SwDate.IsNotEmptyDate(qtTask.DueDate.Value) Then
                    dtpDueDate.Value = qtTask.DueDate.Value
                    dtpDueDate.Checked = True
                Else
                    dtpDueDate.Checked = False
                End If
            End If

            ' Handlers are re-enabled only after every control holds the task's values, so later
            ' user edits are compared with CurrentTask.
            Me.IgnoreChangeEvents = False
        End If
    End Sub
    ''' <summary>
    ''' Mode is set to neutral before ResetInputs so that the status list drops the multi-edit blank
    ''' entry.
    ''' </summary>
    Public Sub SetFormModeNeutral()
        Me.Mode = TaskEditorMode.Neutral
        Me.CurrentQtNode = Nothing
        Me.CurrentTask = Nothing

        ' reset to blank
        Me.ResetInputs()

        Me.grpEditItem.Enabled = False
        Me.IsDirty = False
    End Sub
    ''' <summary>
    ''' Prepares an empty form for a new item under qtNode; CurrentTask stays Nothing, so
    ''' ValidateForm checks the new description against every task of the node.
    ''' </summary>
    Public Sub SetFormModeCreateNew(ByVal qtNode As VeltaLiaGraphNode, ByVal boolIsTask As Boolean)
        Me.Mode = TaskEditorMode.CreateNew
        Me.CurrentQtNode = qtNode
        Me.CurrentTask = Nothing

        ' need to set visibility of task inputs as the blanking
        ' out will default priority to low and set form in edit mode
        ShowTaskInputs(boolIsTask)
        Me.ResetInputs()

        btnSave.Text = "Create"
        txtDescription.Enabled = True
        pnlIsTask.Visible = True
        ' These assignments run while the change handlers are active; in create mode they only
        ' re-show inputs or clear the priority marker, and IsDirty is cleared at the end anyway.
        optIsTask.Checked = boolIsTask
        optIsNote.Checked = Not boolIsTask
        optIsTask.Enabled = False
        optIsNote.Enabled = False
        ' Low is the default priority for new items; its create-mode handler clears the priority
        ' marker instead of setting it, so the default is not counted as a change.
        optPriorityLow.Checked = True
        txtDescription.Enabled = True
        If boolIsTask Then
            grpEditItem.Text = "New Task"
        Else
            grpEditItem.Text = "New Note"
        End If
        grpEditItem.Enabled = True

        txtDescription.Select()
        Me.IsDirty = False
    End Sub
    ''' <summary>
    ''' qtTask must not be Nothing, because its ParentNode becomes CurrentQtNode, which SaveTasks
    ''' uses to save the task list; boolFreezeTask locks the description and hides the choice
    ''' between task and note.
    ''' </summary>
    Public Sub SetFormModeEditSingle(ByVal qtTask As VeltaLiaTaskNode, Optional ByVal boolFreezeTask As Boolean = False)
        ' set the mode and which task has been previously loaded
        Me.Mode = TaskEditorMode.EditSingle
        Me.CurrentQtNode = qtTask.ParentNode
        ' CurrentTask must be set before the checks below, because the optIsTask handler fires
        ' while handlers are active and compares with it.
        Me.CurrentTask = qtTask

        ' set visibility of task fields and load values into controls - calling save does a compare between currrent
        ' values of controls and what was values at time of load
        ShowTaskInputs(qtTask.IsTask.Value)

        ' set which controls are available
        btnSave.Text = "Update"
        optIsTask.Checked = qtTask.IsTask.Value
        optIsNote.Checked = Not qtTask.IsTask.Value
        txtDescription.Enabled = Not boolFreezeTask
        txtNote.Enabled = True
        pnlIsTask.Visible = Not boolFreezeTask
        optIsTask.Enabled = True
        optIsNote.Enabled = True

        ' Loads the values with handlers suppressed; IsDirty is cleared afterwards in case the
        ' task/note toggle raised a marker.
        SetFormControlValues(qtTask)

        ' turn on editing
        If qtTask.IsTask.Value Then
            grpEditItem.Text = "Edit Task"
        Else
            grpEditItem.Text = "Edit Note"
        End If
        grpEditItem.Enabled = True

        Me.IsDirty = False
    End Sub
    ''' <summary>
    ''' Shows the values the tasks have in common; description, note and the task/note choice are
    ''' locked because SaveFormValuesToTaskNode does not write them in this mode. CurrentQtNode is
    ''' left as it was, since saving goes through each task's own parent.
    ''' </summary>
    Public Sub SetFormModeEditMultiple(ByVal listTasks As VeltaLiaTaskList, Optional ByVal boolFreezeTask As Boolean = False)
        ' set control modes and tasks
        Me.Mode = TaskEditorMode.EditMultiple
        Me.CurrentTaskList = listTasks

        ShowTaskInputs(True)
        ' set controls to useable
        btnSave.Text = "Update"

        ' blank out fields
        txtDescription.Text = String.Empty
        txtDescription.Enabled = False
        txtNote.Text = String.Empty
        txtNote.Enabled = False

        optIsTask.Checked = True
        optIsTask.Enabled = False
        optIsNote.Checked = False
        optIsNote.Enabled = False

        ' find common values for the edit list
        Dim mergedTask As VeltaLiaTaskNode = listTasks.GetMergedTask()
        ' set the current task so the validate form change checks will work
        Me.CurrentTask = mergedTask
        ' The merged task becomes the baseline for the status and priority handlers, so a field
        ' reads as changed only when it differs from the merged value.
        SetFormControlValues(mergedTask)

        grpEditItem.Text = "Edit Selected Tasks"
        grpEditItem.Enabled = True

        Me.IsDirty = False
    End Sub
#End Region
#Region " Save Item "
    ''' <summary>
    ''' Asks whether to save pending edits. Returns True when the caller may go on (nothing is
    ''' dirty, the user chose No, or the save succeeded) and False when the user cancelled or
    ''' validation failed.
    ''' </summary>
    Public Function ValidateAndSaveTasks(ByVal boolAllowCancel As Boolean) As Boolean
        Dim strMessage As String
        Dim msBtnArray As MessageBoxButtons

        If Me.IsDirty Then
            strMessage = String.Empty
            Select Case Mode
                Case TaskEditorMode.CreateNew
                    strMessage = "Save changes to the new " & SwString.IIf(optIsTask.Checked, "task", "note") & "?"
                Case TaskEditorMode.EditSingle
                    strMessage = "Save changes to the selected task?"
                Case TaskEditorMode.EditMultiple
                    strMessage = "Save changes to the " & CurrentTaskCount & " selected tasks?"
            End Select

            ' Cancel is offered only when the caller can abort its own action; the same flag also
            ' chooses the wording of validation messages further down.
            msBtnArray = MessageBoxButtons.YesNo
            If boolAllowCancel Then
                msBtnArray = MessageBoxButtons.YesNoCancel
            End If

            ' Any other dialog result falls through to the final Return True.
            Select Case VeltaLiaMessageBox.ShowConfirmMessage(strMessage, msBtnArray, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    Return SaveTasks(boolAllowCancel)
                Case DialogResult.No
                    Return True
                Case DialogResult.Cancel
                    Return False
            End Select
        End If

        Return True
    End Function
    ''' <summary>
    ''' A validation failure returns False and leaves the form in its current mode with the input
    ''' intact; a successful save always ends in neutral mode.
    ''' </summary>
    Public Function SaveTasks(ByVal boolAllowCancel As Boolean) As Boolean
        If ValidateForm(boolAllowCancel) = False Then
            Return False
        End If

        Dim qtTask As VeltaLiaTaskNode
        Dim qtAfterInsert As VeltaLiaGraphNode

        Select Case Me.Mode
            Case TaskEditorMode.CreateNew
                ' The new node comes from the parent's task manager and is filled from the form;
                ' the parent's whole task list is then saved before listeners are notified.
                qtTask = CurrentQtNode.TaskManager.CreateTask()
                SaveFormValuesToTaskNode(qtTask)
                CurrentQtNode.TaskManager.SaveTaskList()
                Me.OnTaskChanged(qtTask, TaskChangedAction.Created)

            Case TaskEditorMode.EditSingle
                SaveFormValuesToTaskNode(Me.CurrentTask)
                CurrentQtNode.TaskManager.SaveTaskList()
                Me.OnTaskChanged(CurrentTask, TaskChangedAction.UpdatedSingle)

            Case TaskEditorMode.EditMultiple
                ' load each task node
                For Each qtTask In Me.CurrentTaskList
                    SaveFormValuesToTaskNode(qtTask)
                Next

                ' only save the parent nodes once in case they own more than one task
                For Each qtAfterInsert In Me.CurrentTaskList.UniqueParentNodeList()
                    qtAfterInsert.TaskManager.SaveTaskList()
                Next

                For Each qtTask In CurrentTaskList
                    Me.OnTaskChanged(qtTask, TaskChangedAction.UpdatedMultiple)
                Next
        End Select

        ' resets form
        SetFormModeNeutral()
        Return True
    End Function
    Public Function ValidateForm(ByVal boolAllowCancel As Boolean) As Boolean
        ' Multi-edit never changes descriptions, so there is nothing to check.
        If Me.Mode = TaskEditorMode.EditMultiple Then
            ' nothing to validate for edit mode - values can be anything
            Return True
        End If

        ' validate for create and edit modes - making the description unique for parent
        If txtDescription.Text.Trim() <> String.Empty Then
            ' The uniqueness scan always runs for a new item, but for an existing one only when
            ' its description marker shows, so an unchanged description is never rejected against
            ' itself.
            If Me.Mode = TaskEditorMode.CreateNew OrElse lblDescriptionChanged.Visible = True Then

                Dim strDescription As String = txtDescription.Text.Trim()
                Dim qtTask As VeltaLiaTaskNode

                ' make sure the task isn't deleted and the string matches
                For Each qtTask In Me.CurrentQtNode.GetTaskList()
                    ' The match ignores case, uses the trimmed input, and skips deleted tasks and
                    ' the task being edited; for example, entering ' Call back' fails when another
                    ' live task is named 'call back'.
                    If qtTask.Description.Value.ToLower() = strDescription.ToLower() _
                    AndAlso Not (qtTask.TaskStatus.Value = VeltaLiaTaskSynchStatus.Deleted) _
                    AndAlso Not (qtTask Is Me.CurrentTask) Then
                        ' With cancel allowed, the user is told to choose another description and
                        ' focus returns to the box; otherwise only a notice is shown. In both
                        ' cases the save stops.
                        If boolAllowCancel Then
                            SwForm.DoEvents()
                            VeltaLiaMessageBox.ShowMessage("This Task Description is already in use.  Please enter a different description.")
                            txtDescription.Select()
                        Else
                            SwForm.DoEvents()
                            VeltaLiaMessageBox.ShowMessage("This Task Description is already in use")
                        End If
                        SwForm.DoEvents()
                        Return False
                    End If
                Next
            End If

            ' must have passes unique test
            Return True
        Else
            ' A blank or whitespace-only description fails in create mode and in single edit
            ' alike.
            If boolAllowCancel Then
                SwForm.DoEvents()
                VeltaLiaMessageBox.ShowMessage("Please enter a Description for the Task")
                txtDescription.Select()
            Else
                SwForm.DoEvents()
                VeltaLiaMessageBox.ShowMessage("The Task Description cannot be blank")
            End If
            SwForm.DoEvents()
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes the form values into one task; all three save paths share it, so its rules decide
    ''' what multi-edit can change.
    ''' </summary>
    Private Sub SaveFormValuesToTaskNode(ByVal qtTask As VeltaLiaTaskNode)
        ' Both timestamps are set on every task passed in, whichever fields change.
        qtTask.LastUpdated.Value = DateTime.Now
        qtTask.LastModifiedDate.Value = DateTime.Now

        ' the first three items are not updated on a multiedit
        If Me.Mode <> TaskEditorMode.EditMultiple Then
            qtTask.Description.Value = txtDescription.Text.Trim()
            qtTask.Note.Value = txtNote.Text.Trim()
            qtTask.IsTask.Value = optIsTask.Checked
        End If

        ' check assigned to and priority here as checkboxes have 
        ' different values for each state - and constants are internal and
        ' not accessible by other objects
        Dim P As Integer
        Dim S As String
        ' Task fields are written only while the form shows a task; saving a note leaves them as
        ' they were.
        If optIsTask.Checked Then
            ' Assigned-to is written only when its marker shows, so an untouched box in multi-edit
            ' does not overwrite each task's assignee.
            If lblAssignedToChanged.Visible Then
                qtTask.AssignedTo.Value = GetAssignedToValue().Trim()
            End If

            P = GetPriority()

            ' A priority of 0 means no button is checked, and the task keeps its existing
            ' priority.
            If P <> 0 Then
                qtTask.Priority.Value = P
            End If
            ' Status drives IsComplete: 'Complete' sets it, any other non-blank status clears it,
            ' and the blank multi-edit entry changes neither.
            S = cbxStatus.SelectedItem.ToString()
            If S <> String.Empty Then
                If S = "Complete" Then
                    qtTask.IsComplete.Value = True
                Else
                    qtTask.IsComplete.Value = False
                End If
                qtTask.Status.Value = S
            End If
            ' The due date is written only when it was changed; an unchecked picker stores
            ' SwDate.EmptyDate rather than the picker's date.
            If lblDueDateChanged.Visible Then
                If dtpDueDate.Checked Then
                    qtTask.DueDate.Value = dtpDueDate.Value
                Else
                    qtTask.DueDate.Value = SwDate.EmptyDate
                End If
            End If
        End If
    End Sub
#End Region
#Region " State Change Handlers "
    Private Sub optIsTask_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optIsTask.CheckedChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        Dim boolDirty As Boolean

        ' Only single edit compares with the loaded task; in every mode the inputs are then
        ' re-shown, which also hides the markers on the task fields.
        If Me.Mode = TaskEditorMode.EditSingle Then
            boolDirty = CurrentTask.IsTask.Value <> optIsTask.Checked
            lblIsTaskChanged.Visible = boolDirty
            btnSave.Enabled = btnSave.Enabled Or boolDirty
        End If

        ShowTaskInputs(optIsTask.Checked)
    End Sub
    Private Sub txtDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        Dim boolDirty As Boolean
        ' In create mode any typing counts as a change, and single edit compares the raw text with
        ' the stored description; multi-edit leaves boolDirty False, so the marker stays hidden.
        If Me.Mode = TaskEditorMode.CreateNew Then
            boolDirty = True
        ElseIf Me.Mode = TaskEditorMode.EditSingle Then
            boolDirty = CurrentTask.Description.Value <> txtDescription.Text
        End If

        lblDescriptionChanged.Visible = boolDirty
        btnSave.Enabled = btnSave.Enabled Or boolDirty
    End Sub
    Private Sub txtNote_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNote.TextChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        Dim boolDirty As Boolean
        If Me.Mode = TaskEditorMode.CreateNew Then
            boolDirty = True
        ElseIf Me.Mode = TaskEditorMode.EditSingle Then
            boolDirty = CurrentTask.Note.Value <> txtNote.Text
        End If

        lblNoteChanged.Visible = boolDirty
        btnSave.Enabled = btnSave.Enabled Or boolDirty
    End Sub
    ''      PURPOSE: ENABLES SAVE BUTTON WHEN USER HAS SELECTED A NEW ITEM
    ''               IN THE COMBOBOX
    Private Sub cbxAssignedTo_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxAssignedTo.SelectedValueChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        Dim boolDirty As Boolean
        If Me.Mode = TaskEditorMode.CreateNew Then
            boolDirty = True
        ElseIf Me.Mode = TaskEditorMode.EditSingle Then
            ' Single edit compares the stored value text with the selected item's value text or,
            ' when no item is selected, with the typed text; multi-edit marks any change.
            boolDirty = CurrentTask.AssignedTo.Value <> GetAssignedToValue()
        ElseIf Me.Mode = TaskEditorMode.EditMultiple Then
            boolDirty = True
        End If

        lblAssignedToChanged.Visible = boolDirty
        btnSave.Enabled = btnSave.Enabled Or boolDirty
    End Sub
    ''      PURPOSE: ENABLES SAVE BUTTON WHEN USER HAS SELECTED DIFFERENT ITEM
    ''               IN COMBOBOX
    Private Sub cbxAssignedTo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxAssignedTo.TextChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        Dim boolDirty As Boolean
        If Me.Mode = TaskEditorMode.CreateNew Then
            boolDirty = True
        ElseIf Me.Mode = TaskEditorMode.EditSingle Then
            ' Typing and selecting both reach this same comparison, so either one sets the marker.
            boolDirty = CurrentTask.AssignedTo.Value <> GetAssignedToValue()
        ElseIf Me.Mode = TaskEditorMode.EditMultiple Then
            boolDirty = True
        End If

        lblAssignedToChanged.Visible = boolDirty
        btnSave.Enabled = btnSave.Enabled Or boolDirty
    End Sub
    Private Sub cbxStatus_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxStatus.TextChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        Dim boolDirty As Boolean
        If Me.Mode = TaskEditorMode.CreateNew Then
            boolDirty = True
        ElseIf Me.Mode = TaskEditorMode.EditSingle OrElse Me.Mode = TaskEditorMode.EditMultiple Then
            ' In multi-edit CurrentTask is the merged task, so choosing the merged status again
            ' hides the marker.
            boolDirty = CurrentTask.Status.Value <> cbxStatus.Text
        End If

        lblStatusChanged.Visible = boolDirty
        btnSave.Enabled = btnSave.Enabled Or boolDirty
    End Sub
    Private Sub optPriorityLow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPriorityLow.CheckedChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        ' In the edit modes only the button that became checked updates the marker, so unchecking
        ' the previous button does not overwrite it; for example, with a stored priority of 2,
        ' clicking Low shows the marker because 2 differs from 1.
        Select Case Me.Mode
            Case TaskEditorMode.CreateNew
                ' Low is the create-mode default, so selecting it clears the marker, while Medium
                ' and High set it.
                lblPriorityChanged.Visible = False
            Case TaskEditorMode.EditSingle, TaskEditorMode.EditMultiple
                If optPriorityLow.Checked Then
                    lblPriorityChanged.Visible = CurrentTask.Priority.Value <> 1
                End If
        End Select

        ' A later return to the original value does not disable Save, because the result is ORed
        ' into the button's current state.
        btnSave.Enabled = btnSave.Enabled Or lblPriorityChanged.Visible
    End Sub
    Private Sub optPriorityMedium_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPriorityMedium.CheckedChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        Select Case Me.Mode
            Case TaskEditorMode.CreateNew
                lblPriorityChanged.Visible = True
            Case TaskEditorMode.EditSingle, TaskEditorMode.EditMultiple
                If optPriorityMedium.Checked Then
                    lblPriorityChanged.Visible = CurrentTask.Priority.Value <> 2
                End If
        End Select

        btnSave.Enabled = btnSave.Enabled Or lblPriorityChanged.Visible
    End Sub
    Private Sub optPriorityHigh_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPriorityHigh.CheckedChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        Select Case Me.Mode
            Case TaskEditorMode.CreateNew
                lblPriorityChanged.Visible = True
            Case TaskEditorMode.EditSingle, TaskEditorMode.EditMultiple
                If optPriorityHigh.Checked Then
                    lblPriorityChanged.Visible = CurrentTask.Priority.Value <> 3
                End If
        End Select

        btnSave.Enabled = btnSave.Enabled Or lblPriorityChanged.Visible
    End Sub
    Private Sub dtDueDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpDueDate.ValueChanged
        If Me.IgnoreChangeEvents Then
            Exit Sub
        End If

        Select Case Me.Mode
            Case TaskEditorMode.CreateNew
                lblDueDateChanged.Visible = True
            Case TaskEditorMode.EditSingle
                ' With the picker checked, the date counts as changed if the task had no date or
                ' the dates differ; unchecked, it counts as changed only if the task had a date.
                ' For example, a stored empty date with the picker unchecked shows no marker.
                If dtpDueDate.Checked Then
                    lblDueDateChanged.Visible = _
                        SwDate.IsEmptyDate(CurrentTask.DueDate.Value) _
                     OrElse mvarCurrentTask.DueDate.Value.CompareTo(dtpDueDate.Value) <> 0
                Else
                    lblDueDateChanged.Visible = Not SwDate.IsEmptyDate(CurrentTask.DueDate.Value)
                End If
            Case TaskEditorMode.EditMultiple
                ' Multi-edit marks any change to the picker, so the chosen date, or no date, is
                ' written to every task.
                lblDueDateChanged.Visible = True
        End Select

        btnSave.Enabled = btnSave.Enabled Or lblDueDateChanged.Visible
    End Sub
#End Region
End Class
End Namespace
