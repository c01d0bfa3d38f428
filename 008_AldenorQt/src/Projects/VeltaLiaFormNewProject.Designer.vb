Namespace Projects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormNewProject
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxProjectType = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtProjectName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtProjectManager = New System.Windows.Forms.TextBox()
        Me.txtPrimaryField = New System.Windows.Forms.TextBox()
        Me.lblProjectManager = New System.Windows.Forms.Label()
        Me.lblPrimaryField = New System.Windows.Forms.Label()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(48, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Project Type:"
        '
        'cbxProjectType
        '
        Me.cbxProjectType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cbxProjectType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxProjectType.FormattingEnabled = True
        Me.cbxProjectType.Location = New System.Drawing.Point(124, 14)
        Me.cbxProjectType.Name = "cbxProjectType"
        Me.cbxProjectType.Size = New System.Drawing.Size(150, 21)
        Me.cbxProjectType.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtProjectName)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtProjectManager)
        Me.GroupBox1.Controls.Add(Me.txtPrimaryField)
        Me.GroupBox1.Controls.Add(Me.lblProjectManager)
        Me.GroupBox1.Controls.Add(Me.lblPrimaryField)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(268, 113)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Project Details"
        '
        'txtProjectName
        '
        Me.txtProjectName.Location = New System.Drawing.Point(112, 18)
        Me.txtProjectName.Name = "txtProjectName"
        Me.txtProjectName.Size = New System.Drawing.Size(150, 20)
        Me.txtProjectName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Project Name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtProjectManager
        '
        Me.txtProjectManager.Location = New System.Drawing.Point(112, 70)
        Me.txtProjectManager.Name = "txtProjectManager"
        Me.txtProjectManager.Size = New System.Drawing.Size(150, 20)
        Me.txtProjectManager.TabIndex = 5
        '
        'txtPrimaryField
        '
        Me.txtPrimaryField.Location = New System.Drawing.Point(112, 44)
        Me.txtPrimaryField.Name = "txtPrimaryField"
        Me.txtPrimaryField.Size = New System.Drawing.Size(150, 20)
        Me.txtPrimaryField.TabIndex = 3
        '
        'lblProjectManager
        '
        Me.lblProjectManager.AutoSize = True
        Me.lblProjectManager.Location = New System.Drawing.Point(18, 73)
        Me.lblProjectManager.Name = "lblProjectManager"
        Me.lblProjectManager.Size = New System.Drawing.Size(88, 13)
        Me.lblProjectManager.TabIndex = 4
        Me.lblProjectManager.Text = "Project Manager:"
        '
        'lblPrimaryField
        '
        Me.lblPrimaryField.Location = New System.Drawing.Point(6, 47)
        Me.lblPrimaryField.Name = "lblPrimaryField"
        Me.lblPrimaryField.Size = New System.Drawing.Size(100, 13)
        Me.lblPrimaryField.TabIndex = 2
        Me.lblPrimaryField.Text = "Customer Name:"
        Me.lblPrimaryField.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnCreate
        '
        Me.btnCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreate.Location = New System.Drawing.Point(124, 170)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 3
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(205, 170)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormNewProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 205)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cbxProjectType)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormNewProject"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Project"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxProjectType As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtProjectManager As System.Windows.Forms.TextBox
    Friend WithEvents txtPrimaryField As System.Windows.Forms.TextBox
    Friend WithEvents lblProjectManager As System.Windows.Forms.Label
    Friend WithEvents lblPrimaryField As System.Windows.Forms.Label
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtProjectName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
