Namespace UI.Node
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormTaskChecklistReports
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.grpOptionsBackground = New System.Windows.Forms.GroupBox()
        Me.chkIncludeKey = New System.Windows.Forms.CheckBox()
        Me.optBackgroundNone = New System.Windows.Forms.RadioButton()
        Me.optBackgroundGrayScale = New System.Windows.Forms.RadioButton()
        Me.optBackgroundColors = New System.Windows.Forms.RadioButton()
        Me.grpOptionsEmitForUnfinishedTasks = New System.Windows.Forms.GroupBox()
        Me.optUnfinishedAsBox = New System.Windows.Forms.RadioButton()
        Me.optUnfinishedAsDueDate = New System.Windows.Forms.RadioButton()
        Me.optUnfinishedAsInitials = New System.Windows.Forms.RadioButton()
        Me.btnRunReport = New System.Windows.Forms.Button()
        Me.pbStatus = New System.Windows.Forms.ProgressBar()
        Me.optReportTypeList = New System.Windows.Forms.RadioButton()
        Me.optReportTypeStatistics = New System.Windows.Forms.RadioButton()
        Me.optReportTypeChecklist = New System.Windows.Forms.RadioButton()
        Me.grpReportType = New System.Windows.Forms.GroupBox()
        Me.grpOptionsBackground.SuspendLayout()
        Me.grpOptionsEmitForUnfinishedTasks.SuspendLayout()
        Me.grpReportType.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpOptionsBackground
        '
        Me.grpOptionsBackground.Controls.Add(Me.chkIncludeKey)
        Me.grpOptionsBackground.Controls.Add(Me.optBackgroundNone)
        Me.grpOptionsBackground.Controls.Add(Me.optBackgroundGrayScale)
        Me.grpOptionsBackground.Controls.Add(Me.optBackgroundColors)
        Me.grpOptionsBackground.Location = New System.Drawing.Point(202, 122)
        Me.grpOptionsBackground.Name = "grpOptionsBackground"
        Me.grpOptionsBackground.Size = New System.Drawing.Size(250, 119)
        Me.grpOptionsBackground.TabIndex = 1
        Me.grpOptionsBackground.TabStop = False
        Me.grpOptionsBackground.Text = "Color Cell Background based on Task Status"
        '
        'chkIncludeKey
        '
        Me.chkIncludeKey.AutoSize = True
        Me.chkIncludeKey.Enabled = False
        Me.chkIncludeKey.Location = New System.Drawing.Point(6, 96)
        Me.chkIncludeKey.Name = "chkIncludeKey"
        Me.chkIncludeKey.Size = New System.Drawing.Size(159, 17)
        Me.chkIncludeKey.TabIndex = 4
        Me.chkIncludeKey.Text = "Include Color Key on Report"
        Me.chkIncludeKey.UseVisualStyleBackColor = True
        '
        'optBackgroundNone
        '
        Me.optBackgroundNone.AutoSize = True
        Me.optBackgroundNone.Checked = True
        Me.optBackgroundNone.Location = New System.Drawing.Point(6, 19)
        Me.optBackgroundNone.Name = "optBackgroundNone"
        Me.optBackgroundNone.Size = New System.Drawing.Size(71, 17)
        Me.optBackgroundNone.TabIndex = 3
        Me.optBackgroundNone.TabStop = True
        Me.optBackgroundNone.Text = "No Colors"
        Me.optBackgroundNone.UseVisualStyleBackColor = True
        '
        'optBackgroundGrayScale
        '
        Me.optBackgroundGrayScale.AutoSize = True
        Me.optBackgroundGrayScale.Location = New System.Drawing.Point(6, 65)
        Me.optBackgroundGrayScale.Name = "optBackgroundGrayScale"
        Me.optBackgroundGrayScale.Size = New System.Drawing.Size(77, 17)
        Me.optBackgroundGrayScale.TabIndex = 1
        Me.optBackgroundGrayScale.Text = "Gray Scale"
        Me.optBackgroundGrayScale.UseVisualStyleBackColor = True
        '
        'optBackgroundColors
        '
        Me.optBackgroundColors.AutoSize = True
        Me.optBackgroundColors.Location = New System.Drawing.Point(6, 42)
        Me.optBackgroundColors.Name = "optBackgroundColors"
        Me.optBackgroundColors.Size = New System.Drawing.Size(54, 17)
        Me.optBackgroundColors.TabIndex = 0
        Me.optBackgroundColors.Text = "Colors"
        Me.optBackgroundColors.UseVisualStyleBackColor = True
        '
        'grpOptionsEmitForUnfinishedTasks
        '
        Me.grpOptionsEmitForUnfinishedTasks.Controls.Add(Me.optUnfinishedAsBox)
        Me.grpOptionsEmitForUnfinishedTasks.Controls.Add(Me.optUnfinishedAsDueDate)
        Me.grpOptionsEmitForUnfinishedTasks.Controls.Add(Me.optUnfinishedAsInitials)
        Me.grpOptionsEmitForUnfinishedTasks.Location = New System.Drawing.Point(202, 12)
        Me.grpOptionsEmitForUnfinishedTasks.Name = "grpOptionsEmitForUnfinishedTasks"
        Me.grpOptionsEmitForUnfinishedTasks.Size = New System.Drawing.Size(250, 104)
        Me.grpOptionsEmitForUnfinishedTasks.TabIndex = 3
        Me.grpOptionsEmitForUnfinishedTasks.TabStop = False
        Me.grpOptionsEmitForUnfinishedTasks.Text = "Show Unfinished Tasks As"
        '
        'optUnfinishedAsBox
        '
        Me.optUnfinishedAsBox.AutoSize = True
        Me.optUnfinishedAsBox.Checked = True
        Me.optUnfinishedAsBox.Location = New System.Drawing.Point(6, 19)
        Me.optUnfinishedAsBox.Name = "optUnfinishedAsBox"
        Me.optUnfinishedAsBox.Size = New System.Drawing.Size(116, 17)
        Me.optUnfinishedAsBox.TabIndex = 6
        Me.optUnfinishedAsBox.TabStop = True
        Me.optUnfinishedAsBox.Text = "Empty Checkboxes"
        Me.optUnfinishedAsBox.UseVisualStyleBackColor = True
        '
        'optUnfinishedAsDueDate
        '
        Me.optUnfinishedAsDueDate.AutoSize = True
        Me.optUnfinishedAsDueDate.Location = New System.Drawing.Point(6, 65)
        Me.optUnfinishedAsDueDate.Name = "optUnfinishedAsDueDate"
        Me.optUnfinishedAsDueDate.Size = New System.Drawing.Size(71, 17)
        Me.optUnfinishedAsDueDate.TabIndex = 5
        Me.optUnfinishedAsDueDate.Text = "Due Date"
        Me.optUnfinishedAsDueDate.UseVisualStyleBackColor = True
        '
        'optUnfinishedAsInitials
        '
        Me.optUnfinishedAsInitials.AutoSize = True
        Me.optUnfinishedAsInitials.Location = New System.Drawing.Point(6, 42)
        Me.optUnfinishedAsInitials.Name = "optUnfinishedAsInitials"
        Me.optUnfinishedAsInitials.Size = New System.Drawing.Size(174, 17)
        Me.optUnfinishedAsInitials.TabIndex = 4
        Me.optUnfinishedAsInitials.Text = "Initials of ""Assigned To"" Person"
        Me.optUnfinishedAsInitials.UseVisualStyleBackColor = True
        '
        'btnRunReport
        '
        Me.btnRunReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRunReport.Location = New System.Drawing.Point(345, 292)
        Me.btnRunReport.Name = "btnRunReport"
        Me.btnRunReport.Size = New System.Drawing.Size(107, 23)
        Me.btnRunReport.TabIndex = 5
        Me.btnRunReport.Text = "Run Report"
        Me.btnRunReport.UseVisualStyleBackColor = True
        '
        'pbStatus
        '
        Me.pbStatus.Location = New System.Drawing.Point(12, 253)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(440, 18)
        Me.pbStatus.TabIndex = 6
        '
        'optReportTypeList
        '
        Me.optReportTypeList.AutoSize = True
        Me.optReportTypeList.Checked = True
        Me.optReportTypeList.Location = New System.Drawing.Point(16, 23)
        Me.optReportTypeList.Name = "optReportTypeList"
        Me.optReportTypeList.Size = New System.Drawing.Size(103, 17)
        Me.optReportTypeList.TabIndex = 7
        Me.optReportTypeList.TabStop = True
        Me.optReportTypeList.Text = "Task List Report"
        Me.optReportTypeList.UseVisualStyleBackColor = True
        '
        'optReportTypeStatistics
        '
        Me.optReportTypeStatistics.AutoSize = True
        Me.optReportTypeStatistics.Location = New System.Drawing.Point(16, 46)
        Me.optReportTypeStatistics.Name = "optReportTypeStatistics"
        Me.optReportTypeStatistics.Size = New System.Drawing.Size(129, 17)
        Me.optReportTypeStatistics.TabIndex = 8
        Me.optReportTypeStatistics.Text = "Task Statistics Report"
        Me.optReportTypeStatistics.UseVisualStyleBackColor = True
        '
        'optReportTypeChecklist
        '
        Me.optReportTypeChecklist.AutoSize = True
        Me.optReportTypeChecklist.Location = New System.Drawing.Point(16, 69)
        Me.optReportTypeChecklist.Name = "optReportTypeChecklist"
        Me.optReportTypeChecklist.Size = New System.Drawing.Size(130, 17)
        Me.optReportTypeChecklist.TabIndex = 9
        Me.optReportTypeChecklist.Text = "Task Checklist Report"
        Me.optReportTypeChecklist.UseVisualStyleBackColor = True
        '
        'grpReportType
        '
        Me.grpReportType.Controls.Add(Me.optReportTypeList)
        Me.grpReportType.Controls.Add(Me.optReportTypeChecklist)
        Me.grpReportType.Controls.Add(Me.optReportTypeStatistics)
        Me.grpReportType.Location = New System.Drawing.Point(12, 12)
        Me.grpReportType.Name = "grpReportType"
        Me.grpReportType.Size = New System.Drawing.Size(184, 104)
        Me.grpReportType.TabIndex = 10
        Me.grpReportType.TabStop = False
        Me.grpReportType.Text = "Report Type"
        '
        'VeltaLiaFormTaskChecklistReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 327)
        Me.Controls.Add(Me.grpOptionsBackground)
        Me.Controls.Add(Me.grpOptionsEmitForUnfinishedTasks)
        Me.Controls.Add(Me.grpReportType)
        Me.Controls.Add(Me.pbStatus)
        Me.Controls.Add(Me.btnRunReport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormTaskChecklistReports"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Task Reports"
        Me.grpOptionsBackground.ResumeLayout(False)
        Me.grpOptionsBackground.PerformLayout()
        Me.grpOptionsEmitForUnfinishedTasks.ResumeLayout(False)
        Me.grpOptionsEmitForUnfinishedTasks.PerformLayout()
        Me.grpReportType.ResumeLayout(False)
        Me.grpReportType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpOptionsBackground As System.Windows.Forms.GroupBox
    Friend WithEvents chkIncludeKey As System.Windows.Forms.CheckBox
    Friend WithEvents optBackgroundNone As System.Windows.Forms.RadioButton
    Friend WithEvents optBackgroundGrayScale As System.Windows.Forms.RadioButton
    Friend WithEvents optBackgroundColors As System.Windows.Forms.RadioButton
    Friend WithEvents grpOptionsEmitForUnfinishedTasks As System.Windows.Forms.GroupBox
    Friend WithEvents optUnfinishedAsBox As System.Windows.Forms.RadioButton
    Friend WithEvents optUnfinishedAsDueDate As System.Windows.Forms.RadioButton
    Friend WithEvents optUnfinishedAsInitials As System.Windows.Forms.RadioButton
    Friend WithEvents btnRunReport As System.Windows.Forms.Button
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents optReportTypeList As System.Windows.Forms.RadioButton
    Friend WithEvents optReportTypeStatistics As System.Windows.Forms.RadioButton
    Friend WithEvents optReportTypeChecklist As System.Windows.Forms.RadioButton
    Friend WithEvents grpReportType As System.Windows.Forms.GroupBox
End Class
End Namespace
