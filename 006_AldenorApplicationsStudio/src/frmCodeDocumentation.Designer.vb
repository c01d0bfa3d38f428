<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCodeDocumentation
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

   Friend WithEvents fnbXml As Aldenor.IO.FileNameBrowser
   Friend WithEvents fnbXslt As Aldenor.IO.FileNameBrowser
   Friend WithEvents btnGenerate As System.Windows.Forms.Button
   Friend WithEvents btnView As System.Windows.Forms.Button
   Friend WithEvents btnClose As Button

    'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Me.fnbXml = New Aldenor.IO.FileNameBrowser
      Me.fnbXslt = New Aldenor.IO.FileNameBrowser
      Me.btnGenerate = New System.Windows.Forms.Button()
      Me.btnView = New System.Windows.Forms.Button()
      Me.btnClose = New Button()
      Me.SuspendLayout()
      '
      'fnbXml
      '
      Me.fnbXml.CheckFileExists = True
      Me.fnbXml.FileName = ""
      Me.fnbXml.FolderName = ""
      Me.fnbXml.LabelText = "Xml File:"
      Me.fnbXml.Location = New System.Drawing.Point(24, 12)
      Me.fnbXml.Name = "fnbXml"
      Me.fnbXml.OpenDialogFilter = "All Files (*.*)|*.*"
      Me.fnbXml.OpenDialogTitle = "Select a File"
      Me.fnbXml.Size = New System.Drawing.Size(328, 24)
      Me.fnbXml.TabIndex = 0
      '
      'fnbXslt
      '
      Me.fnbXslt.CheckFileExists = True
      Me.fnbXslt.FileName = ""
      Me.fnbXslt.FolderName = ""
      Me.fnbXslt.LabelText = "Xslt File:"
      Me.fnbXslt.Location = New System.Drawing.Point(24, 42)
      Me.fnbXslt.Name = "fnbXslt"
      Me.fnbXslt.OpenDialogFilter = "All Files (*.*)|*.*"
      Me.fnbXslt.OpenDialogTitle = "Select a File"
      Me.fnbXslt.Size = New System.Drawing.Size(328, 24)
      Me.fnbXslt.TabIndex = 1
      '
      'btnGenerate
      '
      Me.btnGenerate.Location = New System.Drawing.Point(171, 98)
      Me.btnGenerate.Name = "btnGenerate"
      Me.btnGenerate.Size = New System.Drawing.Size(75, 23)
      Me.btnGenerate.TabIndex = 2
      Me.btnGenerate.Text = "Generate"
      Me.btnGenerate.UseVisualStyleBackColor = True
      '
      'btnView
      '
      Me.btnView.Enabled = False
      Me.btnView.Location = New System.Drawing.Point(263, 98)
      Me.btnView.Name = "btnView"
      Me.btnView.Size = New System.Drawing.Size(75, 23)
      Me.btnView.TabIndex = 3
      Me.btnView.Text = "View"
      Me.btnView.UseVisualStyleBackColor = True
      '
      'btnClose
      '
      Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
      Me.btnClose.Location = New System.Drawing.Point(355, 98)
      Me.btnClose.Name = "btnClose"
      Me.btnClose.Size = New System.Drawing.Size(75, 23)
      Me.btnClose.TabIndex = 4
      Me.btnClose.Text = "Close"
      Me.btnClose.UseVisualStyleBackColor = True
      '
      'frmCodeDocumentation
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(442, 133)
      Me.ControlBox = False
      Me.Controls.Add(Me.btnClose)
      Me.Controls.Add(Me.btnView)
      Me.Controls.Add(Me.btnGenerate)
      Me.Controls.Add(Me.fnbXslt)
      Me.Controls.Add(Me.fnbXml)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.Name = "frmCodeDocumentation"
      Me.Text = "Code Documentation"
      Me.ResumeLayout(False)

   End Sub

End Class
