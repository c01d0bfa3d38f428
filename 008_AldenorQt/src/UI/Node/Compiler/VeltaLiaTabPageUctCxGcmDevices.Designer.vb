Namespace UI.Node.Compiler
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctCxGcmDevices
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
      Me.btnEditRecords = New System.Windows.Forms.Button
      Me.grpSyncToParentDevice = New System.Windows.Forms.GroupBox
      Me.btnSelectParent = New System.Windows.Forms.Button
      Me.cbxSynchToParentDevice = New System.Windows.Forms.ComboBox
      Me.Label1 = New System.Windows.Forms.Label
      Me.btnFindUnlinkedRecords = New System.Windows.Forms.Button
      Me.btnDeleteUnlinkedRecords = New System.Windows.Forms.Button
      Me.grpSyncToParentDevice.SuspendLayout()
      Me.SuspendLayout()
      '
      'btnEditRecords
      '
      Me.btnEditRecords.Anchor = System.Windows.Forms.AnchorStyles.Top
      Me.btnEditRecords.Location = New System.Drawing.Point(152, 128)
      Me.btnEditRecords.Name = "btnEditRecords"
      Me.btnEditRecords.Size = New System.Drawing.Size(117, 23)
      Me.btnEditRecords.TabIndex = 1
      Me.btnEditRecords.Text = "Edit Records..."
      Me.btnEditRecords.UseVisualStyleBackColor = True
      '
      'grpSyncToParentDevice
      '
      Me.grpSyncToParentDevice.Anchor = System.Windows.Forms.AnchorStyles.Top
      Me.grpSyncToParentDevice.Controls.Add(Me.btnSelectParent)
      Me.grpSyncToParentDevice.Controls.Add(Me.cbxSynchToParentDevice)
      Me.grpSyncToParentDevice.Controls.Add(Me.Label1)
      Me.grpSyncToParentDevice.Location = New System.Drawing.Point(35, 22)
      Me.grpSyncToParentDevice.Name = "grpSyncToParentDevice"
      Me.grpSyncToParentDevice.Size = New System.Drawing.Size(354, 74)
      Me.grpSyncToParentDevice.TabIndex = 3
      Me.grpSyncToParentDevice.TabStop = False
      Me.grpSyncToParentDevice.Text = "Synch to Devices On Gcm"
      '
      'btnSelectParent
      '
      Me.btnSelectParent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.btnSelectParent.Enabled = False
      Me.btnSelectParent.Location = New System.Drawing.Point(273, 26)
      Me.btnSelectParent.Name = "btnSelectParent"
      Me.btnSelectParent.Size = New System.Drawing.Size(75, 23)
      Me.btnSelectParent.TabIndex = 2
      Me.btnSelectParent.Text = "Select"
      Me.btnSelectParent.UseVisualStyleBackColor = True
      '
      'cbxSynchToParentDevice
      '
      Me.cbxSynchToParentDevice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cbxSynchToParentDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.cbxSynchToParentDevice.FormattingEnabled = True
      Me.cbxSynchToParentDevice.Location = New System.Drawing.Point(79, 26)
      Me.cbxSynchToParentDevice.Name = "cbxSynchToParentDevice"
      Me.cbxSynchToParentDevice.Size = New System.Drawing.Size(185, 21)
      Me.cbxSynchToParentDevice.TabIndex = 0
      '
      'Label1
      '
      Me.Label1.AutoSize = True
      Me.Label1.Location = New System.Drawing.Point(6, 29)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(67, 13)
      Me.Label1.TabIndex = 1
      Me.Label1.Text = "Select GCM:"
      '
      'btnFindUnlinkedRecords
      '
      Me.btnFindUnlinkedRecords.Anchor = System.Windows.Forms.AnchorStyles.Top
      Me.btnFindUnlinkedRecords.Location = New System.Drawing.Point(137, 193)
      Me.btnFindUnlinkedRecords.Name = "btnFindUnlinkedRecords"
      Me.btnFindUnlinkedRecords.Size = New System.Drawing.Size(147, 23)
      Me.btnFindUnlinkedRecords.TabIndex = 4
      Me.btnFindUnlinkedRecords.Text = "Find Unlinked Records..."
      Me.btnFindUnlinkedRecords.UseVisualStyleBackColor = True
      '
      'btnDeleteUnlinkedRecords
      '
      Me.btnDeleteUnlinkedRecords.Anchor = System.Windows.Forms.AnchorStyles.Top
      Me.btnDeleteUnlinkedRecords.Location = New System.Drawing.Point(137, 222)
      Me.btnDeleteUnlinkedRecords.Name = "btnDeleteUnlinkedRecords"
      Me.btnDeleteUnlinkedRecords.Size = New System.Drawing.Size(147, 23)
      Me.btnDeleteUnlinkedRecords.TabIndex = 5
      Me.btnDeleteUnlinkedRecords.Text = "Delete Unlinked Records..."
      Me.btnDeleteUnlinkedRecords.UseVisualStyleBackColor = True
      '
      'VeltaLiaTabPageUctCxGcmDevices
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BackColor = System.Drawing.Color.Transparent
      Me.Controls.Add(Me.btnDeleteUnlinkedRecords)
      Me.Controls.Add(Me.btnFindUnlinkedRecords)
      Me.Controls.Add(Me.grpSyncToParentDevice)
      Me.Controls.Add(Me.btnEditRecords)
      Me.Name = "VeltaLiaTabPageUctCxGcmDevices"
      Me.Size = New System.Drawing.Size(425, 310)
      Me.grpSyncToParentDevice.ResumeLayout(False)
      Me.grpSyncToParentDevice.PerformLayout()
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents btnEditRecords As System.Windows.Forms.Button
   Friend WithEvents grpSyncToParentDevice As System.Windows.Forms.GroupBox
   Friend WithEvents btnSelectParent As System.Windows.Forms.Button
   Friend WithEvents cbxSynchToParentDevice As System.Windows.Forms.ComboBox
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents btnFindUnlinkedRecords As System.Windows.Forms.Button
   Friend WithEvents btnDeleteUnlinkedRecords As System.Windows.Forms.Button

End Class
End Namespace
