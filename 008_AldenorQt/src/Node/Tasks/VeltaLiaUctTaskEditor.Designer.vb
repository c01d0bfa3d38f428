Namespace Node.Tasks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctTaskEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpEditItem = New System.Windows.Forms.GroupBox
        Me.lblPriorityChanged = New System.Windows.Forms.Label
        Me.lblDueDateChanged = New System.Windows.Forms.Label
        Me.lblStatusChanged = New System.Windows.Forms.Label
        Me.lblAssignedToChanged = New System.Windows.Forms.Label
        Me.lblNoteChanged = New System.Windows.Forms.Label
        Me.lblDescriptionChanged = New System.Windows.Forms.Label
        Me.pnlIsTask = New System.Windows.Forms.Panel
        Me.lblIsTaskChanged = New System.Windows.Forms.Label
        Me.optIsTask = New System.Windows.Forms.RadioButton
        Me.optIsNote = New System.Windows.Forms.RadioButton
        Me.optPriorityHigh = New System.Windows.Forms.RadioButton
        Me.optPriorityMedium = New System.Windows.Forms.RadioButton
        Me.optPriorityLow = New System.Windows.Forms.RadioButton
        Me.lblAssignedTo = New System.Windows.Forms.Label
        Me.cbxAssignedTo = New System.Windows.Forms.ComboBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.dtpDueDate = New System.Windows.Forms.DateTimePicker
        Me.lblDueDate = New System.Windows.Forms.Label
        Me.lblPriority = New System.Windows.Forms.Label
        Me.cbxStatus = New System.Windows.Forms.ComboBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.txtNote = New System.Windows.Forms.TextBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.lblNote = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.grpEditItem.SuspendLayout()
        Me.pnlIsTask.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpEditItem
        '
        Me.grpEditItem.Controls.Add(Me.lblPriorityChanged)
        Me.grpEditItem.Controls.Add(Me.lblDueDateChanged)
        Me.grpEditItem.Controls.Add(Me.lblStatusChanged)
        Me.grpEditItem.Controls.Add(Me.lblAssignedToChanged)
        Me.grpEditItem.Controls.Add(Me.lblNoteChanged)
        Me.grpEditItem.Controls.Add(Me.lblDescriptionChanged)
        Me.grpEditItem.Controls.Add(Me.pnlIsTask)
        Me.grpEditItem.Controls.Add(Me.optPriorityHigh)
        Me.grpEditItem.Controls.Add(Me.optPriorityMedium)
        Me.grpEditItem.Controls.Add(Me.optPriorityLow)
        Me.grpEditItem.Controls.Add(Me.lblAssignedTo)
        Me.grpEditItem.Controls.Add(Me.cbxAssignedTo)
        Me.grpEditItem.Controls.Add(Me.btnCancel)
        Me.grpEditItem.Controls.Add(Me.btnSave)
        Me.grpEditItem.Controls.Add(Me.dtpDueDate)
        Me.grpEditItem.Controls.Add(Me.lblDueDate)
        Me.grpEditItem.Controls.Add(Me.lblPriority)
        Me.grpEditItem.Controls.Add(Me.cbxStatus)
        Me.grpEditItem.Controls.Add(Me.lblStatus)
        Me.grpEditItem.Controls.Add(Me.txtNote)
        Me.grpEditItem.Controls.Add(Me.txtDescription)
        Me.grpEditItem.Controls.Add(Me.lblNote)
        Me.grpEditItem.Controls.Add(Me.lblDescription)
        Me.grpEditItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpEditItem.Location = New System.Drawing.Point(0, 0)
        Me.grpEditItem.Name = "grpEditItem"
        Me.grpEditItem.Size = New System.Drawing.Size(417, 441)
        Me.grpEditItem.TabIndex = 16
        Me.grpEditItem.TabStop = False
        Me.grpEditItem.Text = "Edit Task"
        '
        'lblPriorityChanged
        '
        Me.lblPriorityChanged.AutoSize = True
        Me.lblPriorityChanged.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPriorityChanged.ForeColor = System.Drawing.Color.Blue
        Me.lblPriorityChanged.Location = New System.Drawing.Point(256, 171)
        Me.lblPriorityChanged.Name = "lblPriorityChanged"
        Me.lblPriorityChanged.Size = New System.Drawing.Size(14, 13)
        Me.lblPriorityChanged.TabIndex = 41
        Me.lblPriorityChanged.Text = "•"
        Me.lblPriorityChanged.Visible = False
        '
        'lblDueDateChanged
        '
        Me.lblDueDateChanged.AutoSize = True
        Me.lblDueDateChanged.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDueDateChanged.ForeColor = System.Drawing.Color.Blue
        Me.lblDueDateChanged.Location = New System.Drawing.Point(201, 223)
        Me.lblDueDateChanged.Name = "lblDueDateChanged"
        Me.lblDueDateChanged.Size = New System.Drawing.Size(14, 13)
        Me.lblDueDateChanged.TabIndex = 40
        Me.lblDueDateChanged.Text = "•"
        Me.lblDueDateChanged.Visible = False
        '
        'lblStatusChanged
        '
        Me.lblStatusChanged.AutoSize = True
        Me.lblStatusChanged.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusChanged.ForeColor = System.Drawing.Color.Blue
        Me.lblStatusChanged.Location = New System.Drawing.Point(241, 144)
        Me.lblStatusChanged.Name = "lblStatusChanged"
        Me.lblStatusChanged.Size = New System.Drawing.Size(14, 13)
        Me.lblStatusChanged.TabIndex = 39
        Me.lblStatusChanged.Text = "•"
        Me.lblStatusChanged.Visible = False
        '
        'lblAssignedToChanged
        '
        Me.lblAssignedToChanged.AutoSize = True
        Me.lblAssignedToChanged.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssignedToChanged.ForeColor = System.Drawing.Color.Blue
        Me.lblAssignedToChanged.Location = New System.Drawing.Point(241, 195)
        Me.lblAssignedToChanged.Name = "lblAssignedToChanged"
        Me.lblAssignedToChanged.Size = New System.Drawing.Size(14, 13)
        Me.lblAssignedToChanged.TabIndex = 38
        Me.lblAssignedToChanged.Text = "•"
        Me.lblAssignedToChanged.Visible = False
        '
        'lblNoteChanged
        '
        Me.lblNoteChanged.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNoteChanged.AutoSize = True
        Me.lblNoteChanged.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoteChanged.ForeColor = System.Drawing.Color.Blue
        Me.lblNoteChanged.Location = New System.Drawing.Point(378, 69)
        Me.lblNoteChanged.Name = "lblNoteChanged"
        Me.lblNoteChanged.Size = New System.Drawing.Size(14, 13)
        Me.lblNoteChanged.TabIndex = 37
        Me.lblNoteChanged.Text = "•"
        Me.lblNoteChanged.Visible = False
        '
        'lblDescriptionChanged
        '
        Me.lblDescriptionChanged.AutoSize = True
        Me.lblDescriptionChanged.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescriptionChanged.ForeColor = System.Drawing.Color.Blue
        Me.lblDescriptionChanged.Location = New System.Drawing.Point(302, 43)
        Me.lblDescriptionChanged.Name = "lblDescriptionChanged"
        Me.lblDescriptionChanged.Size = New System.Drawing.Size(14, 13)
        Me.lblDescriptionChanged.TabIndex = 36
        Me.lblDescriptionChanged.Text = "•"
        Me.lblDescriptionChanged.Visible = False
        '
        'pnlIsTask
        '
        Me.pnlIsTask.Controls.Add(Me.lblIsTaskChanged)
        Me.pnlIsTask.Controls.Add(Me.optIsTask)
        Me.pnlIsTask.Controls.Add(Me.optIsNote)
        Me.pnlIsTask.Location = New System.Drawing.Point(39, 14)
        Me.pnlIsTask.Name = "pnlIsTask"
        Me.pnlIsTask.Size = New System.Drawing.Size(244, 21)
        Me.pnlIsTask.TabIndex = 35
        '
        'lblIsTaskChanged
        '
        Me.lblIsTaskChanged.AutoSize = True
        Me.lblIsTaskChanged.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsTaskChanged.ForeColor = System.Drawing.Color.Blue
        Me.lblIsTaskChanged.Location = New System.Drawing.Point(153, 5)
        Me.lblIsTaskChanged.Name = "lblIsTaskChanged"
        Me.lblIsTaskChanged.Size = New System.Drawing.Size(14, 13)
        Me.lblIsTaskChanged.TabIndex = 41
        Me.lblIsTaskChanged.Text = "•"
        Me.lblIsTaskChanged.Visible = False
        '
        'optIsTask
        '
        Me.optIsTask.AutoSize = True
        Me.optIsTask.Location = New System.Drawing.Point(44, 3)
        Me.optIsTask.Name = "optIsTask"
        Me.optIsTask.Size = New System.Drawing.Size(49, 17)
        Me.optIsTask.TabIndex = 10
        Me.optIsTask.TabStop = True
        Me.optIsTask.Text = "Task"
        Me.optIsTask.UseVisualStyleBackColor = True
        '
        'optIsNote
        '
        Me.optIsNote.AutoSize = True
        Me.optIsNote.Location = New System.Drawing.Point(99, 3)
        Me.optIsNote.Name = "optIsNote"
        Me.optIsNote.Size = New System.Drawing.Size(48, 17)
        Me.optIsNote.TabIndex = 11
        Me.optIsNote.TabStop = True
        Me.optIsNote.Text = "Note"
        Me.optIsNote.UseVisualStyleBackColor = True
        '
        'optPriorityHigh
        '
        Me.optPriorityHigh.AutoSize = True
        Me.optPriorityHigh.Location = New System.Drawing.Point(203, 169)
        Me.optPriorityHigh.Name = "optPriorityHigh"
        Me.optPriorityHigh.Size = New System.Drawing.Size(47, 17)
        Me.optPriorityHigh.TabIndex = 18
        Me.optPriorityHigh.Text = "High"
        Me.optPriorityHigh.UseVisualStyleBackColor = True
        '
        'optPriorityMedium
        '
        Me.optPriorityMedium.AutoSize = True
        Me.optPriorityMedium.Location = New System.Drawing.Point(135, 169)
        Me.optPriorityMedium.Name = "optPriorityMedium"
        Me.optPriorityMedium.Size = New System.Drawing.Size(62, 17)
        Me.optPriorityMedium.TabIndex = 17
        Me.optPriorityMedium.Text = "Medium"
        Me.optPriorityMedium.UseVisualStyleBackColor = True
        '
        'optPriorityLow
        '
        Me.optPriorityLow.AutoSize = True
        Me.optPriorityLow.Checked = True
        Me.optPriorityLow.Location = New System.Drawing.Point(84, 169)
        Me.optPriorityLow.Name = "optPriorityLow"
        Me.optPriorityLow.Size = New System.Drawing.Size(45, 17)
        Me.optPriorityLow.TabIndex = 16
        Me.optPriorityLow.TabStop = True
        Me.optPriorityLow.Text = "Low"
        Me.optPriorityLow.UseVisualStyleBackColor = True
        '
        'lblAssignedTo
        '
        Me.lblAssignedTo.AutoSize = True
        Me.lblAssignedTo.Location = New System.Drawing.Point(8, 195)
        Me.lblAssignedTo.Name = "lblAssignedTo"
        Me.lblAssignedTo.Size = New System.Drawing.Size(69, 13)
        Me.lblAssignedTo.TabIndex = 29
        Me.lblAssignedTo.Text = "Assigned To:"
        '
        'cbxAssignedTo
        '
        Me.cbxAssignedTo.FormattingEnabled = True
        Me.cbxAssignedTo.Location = New System.Drawing.Point(83, 192)
        Me.cbxAssignedTo.Name = "cbxAssignedTo"
        Me.cbxAssignedTo.Size = New System.Drawing.Size(152, 21)
        Me.cbxAssignedTo.TabIndex = 14
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(336, 412)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 21
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(255, 412)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 20
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'dtpDueDate
        '
        Me.dtpDueDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDueDate.Location = New System.Drawing.Point(83, 219)
        Me.dtpDueDate.Name = "dtpDueDate"
        Me.dtpDueDate.ShowCheckBox = True
        Me.dtpDueDate.Size = New System.Drawing.Size(112, 20)
        Me.dtpDueDate.TabIndex = 19
        '
        'lblDueDate
        '
        Me.lblDueDate.AutoSize = True
        Me.lblDueDate.Location = New System.Drawing.Point(21, 223)
        Me.lblDueDate.Name = "lblDueDate"
        Me.lblDueDate.Size = New System.Drawing.Size(56, 13)
        Me.lblDueDate.TabIndex = 23
        Me.lblDueDate.Text = "Due Date:"
        '
        'lblPriority
        '
        Me.lblPriority.AutoSize = True
        Me.lblPriority.Location = New System.Drawing.Point(36, 171)
        Me.lblPriority.Name = "lblPriority"
        Me.lblPriority.Size = New System.Drawing.Size(41, 13)
        Me.lblPriority.TabIndex = 21
        Me.lblPriority.Text = "Priority:"
        '
        'cbxStatus
        '
        Me.cbxStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxStatus.FormattingEnabled = True
        Me.cbxStatus.Location = New System.Drawing.Point(83, 141)
        Me.cbxStatus.Name = "cbxStatus"
        Me.cbxStatus.Size = New System.Drawing.Size(152, 21)
        Me.cbxStatus.TabIndex = 15
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(37, 144)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(40, 13)
        Me.lblStatus.TabIndex = 19
        Me.lblStatus.Text = "Status:"
        '
        'txtNote
        '
        Me.txtNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNote.Location = New System.Drawing.Point(83, 66)
        Me.txtNote.MinimumSize = New System.Drawing.Size(213, 69)
        Me.txtNote.Multiline = True
        Me.txtNote.Name = "txtNote"
        Me.txtNote.Size = New System.Drawing.Size(289, 69)
        Me.txtNote.TabIndex = 13
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(83, 40)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(213, 20)
        Me.txtDescription.TabIndex = 12
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.Location = New System.Drawing.Point(39, 69)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(38, 13)
        Me.lblNote.TabIndex = 16
        Me.lblNote.Text = "Notes:"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(14, 43)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(63, 13)
        Me.lblDescription.TabIndex = 15
        Me.lblDescription.Text = "Description:"
        '
        'VeltaLiaUctTaskEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpEditItem)
        Me.Name = "VeltaLiaUctTaskEditor"
        Me.Size = New System.Drawing.Size(417, 441)
        Me.grpEditItem.ResumeLayout(False)
        Me.grpEditItem.PerformLayout()
        Me.pnlIsTask.ResumeLayout(False)
        Me.pnlIsTask.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpEditItem As System.Windows.Forms.GroupBox
    Friend WithEvents lblPriorityChanged As System.Windows.Forms.Label
    Friend WithEvents lblDueDateChanged As System.Windows.Forms.Label
    Friend WithEvents lblStatusChanged As System.Windows.Forms.Label
    Friend WithEvents lblAssignedToChanged As System.Windows.Forms.Label
    Friend WithEvents lblNoteChanged As System.Windows.Forms.Label
    Friend WithEvents lblDescriptionChanged As System.Windows.Forms.Label
    Friend WithEvents pnlIsTask As System.Windows.Forms.Panel
    Friend WithEvents lblIsTaskChanged As System.Windows.Forms.Label
    Friend WithEvents optIsTask As System.Windows.Forms.RadioButton
    Friend WithEvents optIsNote As System.Windows.Forms.RadioButton
    Friend WithEvents optPriorityHigh As System.Windows.Forms.RadioButton
    Friend WithEvents optPriorityMedium As System.Windows.Forms.RadioButton
    Friend WithEvents optPriorityLow As System.Windows.Forms.RadioButton
    Friend WithEvents lblAssignedTo As System.Windows.Forms.Label
    Friend WithEvents cbxAssignedTo As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents dtpDueDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDueDate As System.Windows.Forms.Label
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents cbxStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents txtNote As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label

End Class
End Namespace
