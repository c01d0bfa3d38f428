<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControllerUtilities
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
        Me.btnValidate = New System.Windows.Forms.Button()
        Me.txtValidation = New System.Windows.Forms.TextBox()
        Me.btnCreateDataTable = New System.Windows.Forms.Button()
        Me.btnCreateShapes = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pbStatus = New System.Windows.Forms.ProgressBar()
        Me.chkFillInValues = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnValidate
        '
        Me.btnValidate.Location = New System.Drawing.Point(16, 19)
        Me.btnValidate.Name = "btnValidate"
        Me.btnValidate.Size = New System.Drawing.Size(86, 25)
        Me.btnValidate.TabIndex = 2
        Me.btnValidate.Text = "Validate"
        Me.btnValidate.UseVisualStyleBackColor = True
        '
        'txtValidation
        '
        Me.txtValidation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtValidation.Location = New System.Drawing.Point(12, 232)
        Me.txtValidation.Multiline = True
        Me.txtValidation.Name = "txtValidation"
        Me.txtValidation.ReadOnly = True
        Me.txtValidation.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtValidation.Size = New System.Drawing.Size(511, 177)
        Me.txtValidation.TabIndex = 3
        '
        'btnCreateDataTable
        '
        Me.btnCreateDataTable.Enabled = False
        Me.btnCreateDataTable.Location = New System.Drawing.Point(108, 19)
        Me.btnCreateDataTable.Name = "btnCreateDataTable"
        Me.btnCreateDataTable.Size = New System.Drawing.Size(123, 25)
        Me.btnCreateDataTable.TabIndex = 4
        Me.btnCreateDataTable.Text = "Create Data Table"
        Me.btnCreateDataTable.UseVisualStyleBackColor = True
        '
        'btnCreateShapes
        '
        Me.btnCreateShapes.Location = New System.Drawing.Point(16, 68)
        Me.btnCreateShapes.Name = "btnCreateShapes"
        Me.btnCreateShapes.Size = New System.Drawing.Size(110, 25)
        Me.btnCreateShapes.TabIndex = 5
        Me.btnCreateShapes.Text = "Create Shapes"
        Me.btnCreateShapes.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCreateDataTable)
        Me.GroupBox1.Controls.Add(Me.btnValidate)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(12, 155)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(249, 52)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnCancel)
        Me.GroupBox2.Controls.Add(Me.pbStatus)
        Me.GroupBox2.Controls.Add(Me.chkFillInValues)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.btnCreateShapes)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(511, 127)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Pull Controllers from Stencils into Drawing"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(422, 73)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(83, 25)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pbStatus
        '
        Me.pbStatus.Location = New System.Drawing.Point(6, 107)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(499, 14)
        Me.pbStatus.TabIndex = 8
        '
        'chkFillInValues
        '
        Me.chkFillInValues.AutoSize = True
        Me.chkFillInValues.Location = New System.Drawing.Point(158, 73)
        Me.chkFillInValues.Name = "chkFillInValues"
        Me.chkFillInValues.Size = New System.Drawing.Size(152, 17)
        Me.chkFillInValues.TabIndex = 7
        Me.chkFillInValues.Text = "Fill in Ponts and Addresses"
        Me.chkFillInValues.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(13, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(492, 40)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Open a DS Drawing; Open Controller Stencils.  This will pull in one of each into " & _
    "the drawing and optionally set point values."
        '
        'frmControllerUtilities
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(535, 421)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtValidation)
        Me.Name = "frmControllerUtilities"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Controller Point Validator"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnValidate As Button
    Friend WithEvents txtValidation As TextBox
    Friend WithEvents btnCreateDataTable As Button
    Friend WithEvents btnCreateShapes As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents chkFillInValues As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents pbStatus As ProgressBar
    Friend WithEvents btnCancel As Button
End Class
