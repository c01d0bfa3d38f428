<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWptUtilities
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
        Me.fnbSolutions = New Aldenor.IO.FolderNameBrowser()
        Me.btnExtractTemplateProperties = New System.Windows.Forms.Button()
        Me.grpSolutions = New System.Windows.Forms.GroupBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpSolutions.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'fnbSolutions
        '
        Me.fnbSolutions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbSolutions.BrowseButtonText = "Browse..."
        Me.fnbSolutions.DefaultRootFolderName = ""
        Me.fnbSolutions.EnableFolderNameEdit = False
        Me.fnbSolutions.FolderName = "C:\Program Files\WorkPlace Tech\Solutions"
        Me.fnbSolutions.LabelText = "Solutions Folder:"
        Me.fnbSolutions.Location = New System.Drawing.Point(6, 19)
        Me.fnbSolutions.Name = "fnbSolutions"
        Me.fnbSolutions.OpenDialogTitle = "Select a Folder"
        Me.fnbSolutions.ShowClearButton = False
        Me.fnbSolutions.Size = New System.Drawing.Size(567, 24)
        Me.fnbSolutions.TabIndex = 0
        '
        'btnExtractTemplateProperties
        '
        Me.btnExtractTemplateProperties.Location = New System.Drawing.Point(6, 60)
        Me.btnExtractTemplateProperties.Name = "btnExtractTemplateProperties"
        Me.btnExtractTemplateProperties.Size = New System.Drawing.Size(167, 23)
        Me.btnExtractTemplateProperties.TabIndex = 1
        Me.btnExtractTemplateProperties.Text = "Extract Template Properties"
        Me.btnExtractTemplateProperties.UseVisualStyleBackColor = True
        '
        'grpSolutions
        '
        Me.grpSolutions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSolutions.Controls.Add(Me.fnbSolutions)
        Me.grpSolutions.Controls.Add(Me.btnExtractTemplateProperties)
        Me.grpSolutions.Location = New System.Drawing.Point(12, 12)
        Me.grpSolutions.Name = "grpSolutions"
        Me.grpSolutions.Size = New System.Drawing.Size(579, 96)
        Me.grpSolutions.TabIndex = 2
        Me.grpSolutions.TabStop = False
        Me.grpSolutions.Text = "Solutions"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 407)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(603, 22)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(121, 17)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'frmWptUtilities
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(603, 429)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grpSolutions)
        Me.Name = "frmWptUtilities"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WorkPlace Tech Utilities"
        Me.grpSolutions.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fnbSolutions As Aldenor.IO.FolderNameBrowser
    Friend WithEvents btnExtractTemplateProperties As System.Windows.Forms.Button
    Friend WithEvents grpSolutions As System.Windows.Forms.GroupBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
End Class
