Namespace UI.Node.Devices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUtcImportNetwork
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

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
        Me.btnImport = New System.Windows.Forms.Button()
        Me.pbStatus = New System.Windows.Forms.ProgressBar()
        Me.btnAutomationOverview = New System.Windows.Forms.Button()
        Me.fileBrowserImport = New Aldenor.IO.FileNameBrowser()
        Me.SuspendLayout()
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(12, 107)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 1
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'pbStatus
        '
        Me.pbStatus.Location = New System.Drawing.Point(12, 153)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(320, 23)
        Me.pbStatus.TabIndex = 2
        '
        'btnAutomationOverview
        '
        Me.btnAutomationOverview.Location = New System.Drawing.Point(160, 107)
        Me.btnAutomationOverview.Name = "btnAutomationOverview"
        Me.btnAutomationOverview.Size = New System.Drawing.Size(172, 23)
        Me.btnAutomationOverview.TabIndex = 3
        Me.btnAutomationOverview.Text = "Generate Automation Overivew"
        Me.btnAutomationOverview.UseVisualStyleBackColor = True
        '
        'fileBrowserImport
        '
        Me.fileBrowserImport.CheckFileExists = True
        Me.fileBrowserImport.FileName = ""
        Me.fileBrowserImport.FolderName = ""
        Me.fileBrowserImport.LabelText = "Import File:"
        Me.fileBrowserImport.Location = New System.Drawing.Point(12, 64)
        Me.fileBrowserImport.Name = "fileBrowserImport"
        Me.fileBrowserImport.OpenDialogFilter = "All Files (*.*)|*.*"
        Me.fileBrowserImport.OpenDialogTitle = "Select a File"
        Me.fileBrowserImport.Size = New System.Drawing.Size(320, 24)
        Me.fileBrowserImport.TabIndex = 0
        '
        'VeltaLiaTabPageUtcImportNetwork
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnAutomationOverview)
        Me.Controls.Add(Me.pbStatus)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.fileBrowserImport)
        Me.Name = "VeltaLiaTabPageUtcImportNetwork"
        Me.Size = New System.Drawing.Size(457, 272)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fileBrowserImport As Aldenor.IO.FileNameBrowser
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents btnAutomationOverview As System.Windows.Forms.Button

End Class
End Namespace
