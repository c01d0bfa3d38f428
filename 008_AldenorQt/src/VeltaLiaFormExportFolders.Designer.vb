<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormExportFolders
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
      Me.fnbExportTo = New Aldenor.IO.FolderNameBrowser
      Me.btnExport = New System.Windows.Forms.Button
      Me.lblStatus = New System.Windows.Forms.Label
      Me.btnAbort = New System.Windows.Forms.Button
      Me.lblMessage = New System.Windows.Forms.Label
      Me.pbExport = New System.Windows.Forms.ProgressBar
      Me.chkIncludeTypeCodes = New System.Windows.Forms.CheckBox
      Me.Label1 = New System.Windows.Forms.Label
      Me.SuspendLayout()
      '
      'fnbExportTo
      '
      Me.fnbExportTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.fnbExportTo.DefaultRootFolderName = ""
      Me.fnbExportTo.EnableFolderNameEdit = True
      Me.fnbExportTo.FolderName = ""
      Me.fnbExportTo.LabelText = "Export To:"
      Me.fnbExportTo.Location = New System.Drawing.Point(12, 59)
      Me.fnbExportTo.Name = "fnbExportTo"
      Me.fnbExportTo.OpenDialogTitle = "Export To..."
      Me.fnbExportTo.Size = New System.Drawing.Size(509, 26)
      Me.fnbExportTo.TabIndex = 0
      '
      'btnExport
      '
      Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.btnExport.Location = New System.Drawing.Point(370, 168)
      Me.btnExport.Name = "btnExport"
      Me.btnExport.Size = New System.Drawing.Size(75, 23)
      Me.btnExport.TabIndex = 1
      Me.btnExport.Text = "Export"
      Me.btnExport.UseVisualStyleBackColor = True
      '
      'lblStatus
      '
      Me.lblStatus.AutoSize = True
      Me.lblStatus.Location = New System.Drawing.Point(9, 120)
      Me.lblStatus.Name = "lblStatus"
      Me.lblStatus.Size = New System.Drawing.Size(40, 13)
      Me.lblStatus.TabIndex = 2
      Me.lblStatus.Text = "Status:"
      '
      'btnAbort
      '
      Me.btnAbort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.btnAbort.Location = New System.Drawing.Point(451, 168)
      Me.btnAbort.Name = "btnAbort"
      Me.btnAbort.Size = New System.Drawing.Size(75, 23)
      Me.btnAbort.TabIndex = 4
      Me.btnAbort.Text = "Cancel"
      Me.btnAbort.UseVisualStyleBackColor = True
      '
      'lblMessage
      '
      Me.lblMessage.AutoSize = True
      Me.lblMessage.Location = New System.Drawing.Point(55, 89)
      Me.lblMessage.Name = "lblMessage"
      Me.lblMessage.Size = New System.Drawing.Size(50, 13)
      Me.lblMessage.TabIndex = 5
      Me.lblMessage.Text = "Message"
      Me.lblMessage.Visible = False
      '
      'pbExport
      '
      Me.pbExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.pbExport.Location = New System.Drawing.Point(12, 139)
      Me.pbExport.Name = "pbExport"
      Me.pbExport.Size = New System.Drawing.Size(514, 20)
      Me.pbExport.TabIndex = 3
      '
      'chkIncludeTypeCodes
      '
      Me.chkIncludeTypeCodes.AutoSize = True
      Me.chkIncludeTypeCodes.Location = New System.Drawing.Point(12, 91)
      Me.chkIncludeTypeCodes.Name = "chkIncludeTypeCodes"
      Me.chkIncludeTypeCodes.Size = New System.Drawing.Size(272, 17)
      Me.chkIncludeTypeCodes.TabIndex = 5
      Me.chkIncludeTypeCodes.Text = "Include Designer Suite Type Codes in Folder Names"
      Me.chkIncludeTypeCodes.UseVisualStyleBackColor = True
      '
      'Label1
      '
      Me.Label1.Location = New System.Drawing.Point(12, 9)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(451, 38)
      Me.Label1.TabIndex = 6
      Me.Label1.Text = "This Utility will export the folders and the files within them to a Windows folder" & _
          " structure outside of Aldenor Studio."
      '
      'VeltaLiaFormExportFolders
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(533, 204)
      Me.Controls.Add(Me.Label1)
      Me.Controls.Add(Me.chkIncludeTypeCodes)
      Me.Controls.Add(Me.btnAbort)
      Me.Controls.Add(Me.pbExport)
      Me.Controls.Add(Me.lblStatus)
      Me.Controls.Add(Me.fnbExportTo)
      Me.Controls.Add(Me.btnExport)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "VeltaLiaFormExportFolders"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "Export Folders..."
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents fnbExportTo As Aldenor.IO.FolderNameBrowser
   Friend WithEvents btnExport As System.Windows.Forms.Button
   Friend WithEvents lblStatus As System.Windows.Forms.Label
   Friend WithEvents btnAbort As System.Windows.Forms.Button
   Friend WithEvents lblMessage As System.Windows.Forms.Label
   Friend WithEvents pbExport As System.Windows.Forms.ProgressBar
   Friend WithEvents chkIncludeTypeCodes As System.Windows.Forms.CheckBox
   Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
