Namespace Node.Devices.Niagara
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormNiagaraStationSave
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.chkSaveToLocalStationFolder = New System.Windows.Forms.CheckBox
        Me.chkSaveToDevicesFileList = New System.Windows.Forms.CheckBox
        Me.cbxSaveToDeviceAs = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(283, 69)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(202, 69)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'chkSaveToLocalStationFolder
        '
        Me.chkSaveToLocalStationFolder.AutoSize = True
        Me.chkSaveToLocalStationFolder.Location = New System.Drawing.Point(12, 12)
        Me.chkSaveToLocalStationFolder.Name = "chkSaveToLocalStationFolder"
        Me.chkSaveToLocalStationFolder.Size = New System.Drawing.Size(225, 17)
        Me.chkSaveToLocalStationFolder.TabIndex = 2
        Me.chkSaveToLocalStationFolder.Text = "Save to Local Station Folder as Config.xml"
        Me.chkSaveToLocalStationFolder.UseVisualStyleBackColor = True
        '
        'chkSaveToDevicesFileList
        '
        Me.chkSaveToDevicesFileList.AutoSize = True
        Me.chkSaveToDevicesFileList.Location = New System.Drawing.Point(12, 35)
        Me.chkSaveToDevicesFileList.Name = "chkSaveToDevicesFileList"
        Me.chkSaveToDevicesFileList.Size = New System.Drawing.Size(148, 17)
        Me.chkSaveToDevicesFileList.TabIndex = 3
        Me.chkSaveToDevicesFileList.Text = "Save to Device's File List:"
        Me.chkSaveToDevicesFileList.UseVisualStyleBackColor = True
        '
        'cbxSaveToDeviceAs
        '
        Me.cbxSaveToDeviceAs.FormattingEnabled = True
        Me.cbxSaveToDeviceAs.Location = New System.Drawing.Point(166, 33)
        Me.cbxSaveToDeviceAs.Name = "cbxSaveToDeviceAs"
        Me.cbxSaveToDeviceAs.Size = New System.Drawing.Size(190, 21)
        Me.cbxSaveToDeviceAs.Sorted = True
        Me.cbxSaveToDeviceAs.TabIndex = 4
        '
        'VeltaLiaFormNiagaraStationSave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(370, 104)
        Me.Controls.Add(Me.cbxSaveToDeviceAs)
        Me.Controls.Add(Me.chkSaveToDevicesFileList)
        Me.Controls.Add(Me.chkSaveToLocalStationFolder)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormNiagaraStationSave"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Save Niagara Station"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents chkSaveToLocalStationFolder As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveToDevicesFileList As System.Windows.Forms.CheckBox
    Friend WithEvents cbxSaveToDeviceAs As System.Windows.Forms.ComboBox
End Class
End Namespace
