Namespace UI.Tools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormSoftwareFileCopy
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
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnPopulateSourceFiles = New System.Windows.Forms.Button
        Me.spcOuter = New System.Windows.Forms.SplitContainer
        Me.spcTop = New System.Windows.Forms.SplitContainer
        Me.lvSourceFiles = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.chkShowDevicesWithSoftwareFile = New System.Windows.Forms.CheckBox
        Me.btnPopulateDestinationDevices = New System.Windows.Forms.Button
        Me.lvDestinationDevices = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.pbAction = New System.Windows.Forms.ProgressBar
        Me.chkActionOverwriteExistingFiles = New System.Windows.Forms.CheckBox
        Me.btnClearSelectedMatch = New System.Windows.Forms.Button
        Me.chkActionAssociateDeviceWithSystem = New System.Windows.Forms.CheckBox
        Me.btnClearAllMatches = New System.Windows.Forms.Button
        Me.chkActionRemoveFileFromFolder = New System.Windows.Forms.CheckBox
        Me.btnMatchSelectedItems = New System.Windows.Forms.Button
        Me.chkActionCopyFileToDevice = New System.Windows.Forms.CheckBox
        Me.btnMatchByRule = New System.Windows.Forms.Button
        Me.btnDoActions = New System.Windows.Forms.Button
        Me.cbxMatchRule = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lvMatches = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.spcOuter.Panel1.SuspendLayout()
        Me.spcOuter.Panel2.SuspendLayout()
        Me.spcOuter.SuspendLayout()
        Me.spcTop.Panel1.SuspendLayout()
        Me.spcTop.Panel2.SuspendLayout()
        Me.spcTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Source Software Files"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Destination Devices"
        '
        'btnPopulateSourceFiles
        '
        Me.btnPopulateSourceFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopulateSourceFiles.Location = New System.Drawing.Point(399, 5)
        Me.btnPopulateSourceFiles.Name = "btnPopulateSourceFiles"
        Me.btnPopulateSourceFiles.Size = New System.Drawing.Size(75, 23)
        Me.btnPopulateSourceFiles.TabIndex = 6
        Me.btnPopulateSourceFiles.Text = "Refresh"
        Me.btnPopulateSourceFiles.UseVisualStyleBackColor = True
        Me.btnPopulateSourceFiles.Visible = False
        '
        'spcOuter
        '
        Me.spcOuter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spcOuter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spcOuter.Location = New System.Drawing.Point(12, 12)
        Me.spcOuter.Name = "spcOuter"
        Me.spcOuter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcOuter.Panel1
        '
        Me.spcOuter.Panel1.Controls.Add(Me.spcTop)
        Me.spcOuter.Panel1MinSize = 75
        '
        'spcOuter.Panel2
        '
        Me.spcOuter.Panel2.Controls.Add(Me.pbAction)
        Me.spcOuter.Panel2.Controls.Add(Me.chkActionOverwriteExistingFiles)
        Me.spcOuter.Panel2.Controls.Add(Me.btnClearSelectedMatch)
        Me.spcOuter.Panel2.Controls.Add(Me.chkActionAssociateDeviceWithSystem)
        Me.spcOuter.Panel2.Controls.Add(Me.btnClearAllMatches)
        Me.spcOuter.Panel2.Controls.Add(Me.chkActionRemoveFileFromFolder)
        Me.spcOuter.Panel2.Controls.Add(Me.btnMatchSelectedItems)
        Me.spcOuter.Panel2.Controls.Add(Me.chkActionCopyFileToDevice)
        Me.spcOuter.Panel2.Controls.Add(Me.btnMatchByRule)
        Me.spcOuter.Panel2.Controls.Add(Me.btnDoActions)
        Me.spcOuter.Panel2.Controls.Add(Me.cbxMatchRule)
        Me.spcOuter.Panel2.Controls.Add(Me.Label4)
        Me.spcOuter.Panel2.Controls.Add(Me.Label3)
        Me.spcOuter.Panel2.Controls.Add(Me.lvMatches)
        Me.spcOuter.Panel2MinSize = 50
        Me.spcOuter.Size = New System.Drawing.Size(866, 645)
        Me.spcOuter.SplitterDistance = 230
        Me.spcOuter.TabIndex = 0
        '
        'spcTop
        '
        Me.spcTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spcTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcTop.Location = New System.Drawing.Point(0, 0)
        Me.spcTop.Name = "spcTop"
        '
        'spcTop.Panel1
        '
        Me.spcTop.Panel1.Controls.Add(Me.lvSourceFiles)
        Me.spcTop.Panel1.Controls.Add(Me.btnPopulateSourceFiles)
        Me.spcTop.Panel1.Controls.Add(Me.Label1)
        Me.spcTop.Panel1MinSize = 75
        '
        'spcTop.Panel2
        '
        Me.spcTop.Panel2.Controls.Add(Me.chkShowDevicesWithSoftwareFile)
        Me.spcTop.Panel2.Controls.Add(Me.btnPopulateDestinationDevices)
        Me.spcTop.Panel2.Controls.Add(Me.lvDestinationDevices)
        Me.spcTop.Panel2.Controls.Add(Me.Label2)
        Me.spcTop.Panel2MinSize = 75
        Me.spcTop.Size = New System.Drawing.Size(866, 230)
        Me.spcTop.SplitterDistance = 479
        Me.spcTop.TabIndex = 0
        '
        'lvSourceFiles
        '
        Me.lvSourceFiles.AlwaysShowSelection = False
        Me.lvSourceFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSourceFiles.ArrowDownName = ""
        Me.lvSourceFiles.ArrowUpName = ""
        Me.lvSourceFiles.ColumnSortingDisabled = False
        Me.lvSourceFiles.FullRowSelect = True
        Me.lvSourceFiles.LastColumnClicked = -1
        Me.lvSourceFiles.Location = New System.Drawing.Point(7, 34)
        Me.lvSourceFiles.MultiSelect = False
        Me.lvSourceFiles.Name = "lvSourceFiles"
        Me.lvSourceFiles.Size = New System.Drawing.Size(467, 191)
        Me.lvSourceFiles.TabIndex = 0
        Me.lvSourceFiles.UseCompatibleStateImageBehavior = False
        Me.lvSourceFiles.View = System.Windows.Forms.View.Details
        '
        'chkShowDevicesWithSoftwareFile
        '
        Me.chkShowDevicesWithSoftwareFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowDevicesWithSoftwareFile.AutoSize = True
        Me.chkShowDevicesWithSoftwareFile.Location = New System.Drawing.Point(3, 208)
        Me.chkShowDevicesWithSoftwareFile.Name = "chkShowDevicesWithSoftwareFile"
        Me.chkShowDevicesWithSoftwareFile.Size = New System.Drawing.Size(220, 17)
        Me.chkShowDevicesWithSoftwareFile.TabIndex = 10
        Me.chkShowDevicesWithSoftwareFile.Text = "Show Devices with Existing Software File"
        Me.chkShowDevicesWithSoftwareFile.UseVisualStyleBackColor = True
        '
        'btnPopulateDestinationDevices
        '
        Me.btnPopulateDestinationDevices.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopulateDestinationDevices.Location = New System.Drawing.Point(303, 5)
        Me.btnPopulateDestinationDevices.Name = "btnPopulateDestinationDevices"
        Me.btnPopulateDestinationDevices.Size = New System.Drawing.Size(75, 23)
        Me.btnPopulateDestinationDevices.TabIndex = 9
        Me.btnPopulateDestinationDevices.Text = "Refresh"
        Me.btnPopulateDestinationDevices.UseVisualStyleBackColor = True
        Me.btnPopulateDestinationDevices.Visible = False
        '
        'lvDestinationDevices
        '
        Me.lvDestinationDevices.AlwaysShowSelection = False
        Me.lvDestinationDevices.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvDestinationDevices.ArrowDownName = ""
        Me.lvDestinationDevices.ArrowUpName = ""
        Me.lvDestinationDevices.ColumnSortingDisabled = False
        Me.lvDestinationDevices.FullRowSelect = True
        Me.lvDestinationDevices.HideSelection = False
        Me.lvDestinationDevices.LastColumnClicked = -1
        Me.lvDestinationDevices.Location = New System.Drawing.Point(3, 34)
        Me.lvDestinationDevices.MultiSelect = False
        Me.lvDestinationDevices.Name = "lvDestinationDevices"
        Me.lvDestinationDevices.Size = New System.Drawing.Size(375, 168)
        Me.lvDestinationDevices.TabIndex = 8
        Me.lvDestinationDevices.UseCompatibleStateImageBehavior = False
        Me.lvDestinationDevices.View = System.Windows.Forms.View.Details
        '
        'pbAction
        '
        Me.pbAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbAction.Location = New System.Drawing.Point(379, 392)
        Me.pbAction.Name = "pbAction"
        Me.pbAction.Size = New System.Drawing.Size(482, 14)
        Me.pbAction.TabIndex = 22
        '
        'chkActionOverwriteExistingFiles
        '
        Me.chkActionOverwriteExistingFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkActionOverwriteExistingFiles.AutoSize = True
        Me.chkActionOverwriteExistingFiles.Checked = True
        Me.chkActionOverwriteExistingFiles.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActionOverwriteExistingFiles.Location = New System.Drawing.Point(379, 363)
        Me.chkActionOverwriteExistingFiles.Name = "chkActionOverwriteExistingFiles"
        Me.chkActionOverwriteExistingFiles.Size = New System.Drawing.Size(232, 17)
        Me.chkActionOverwriteExistingFiles.TabIndex = 21
        Me.chkActionOverwriteExistingFiles.Text = "Overwrite Existing Software Files in Devices"
        Me.chkActionOverwriteExistingFiles.UseVisualStyleBackColor = True
        '
        'btnClearSelectedMatch
        '
        Me.btnClearSelectedMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearSelectedMatch.Location = New System.Drawing.Point(7, 317)
        Me.btnClearSelectedMatch.Name = "btnClearSelectedMatch"
        Me.btnClearSelectedMatch.Size = New System.Drawing.Size(129, 23)
        Me.btnClearSelectedMatch.TabIndex = 20
        Me.btnClearSelectedMatch.Text = "Clear Selected Match"
        Me.btnClearSelectedMatch.UseVisualStyleBackColor = True
        '
        'chkActionAssociateDeviceWithSystem
        '
        Me.chkActionAssociateDeviceWithSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkActionAssociateDeviceWithSystem.AutoSize = True
        Me.chkActionAssociateDeviceWithSystem.Location = New System.Drawing.Point(655, 317)
        Me.chkActionAssociateDeviceWithSystem.Name = "chkActionAssociateDeviceWithSystem"
        Me.chkActionAssociateDeviceWithSystem.Size = New System.Drawing.Size(168, 17)
        Me.chkActionAssociateDeviceWithSystem.TabIndex = 19
        Me.chkActionAssociateDeviceWithSystem.Text = "Associate Device with System"
        Me.chkActionAssociateDeviceWithSystem.UseVisualStyleBackColor = True
        Me.chkActionAssociateDeviceWithSystem.Visible = False
        '
        'btnClearAllMatches
        '
        Me.btnClearAllMatches.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearAllMatches.Location = New System.Drawing.Point(142, 317)
        Me.btnClearAllMatches.Name = "btnClearAllMatches"
        Me.btnClearAllMatches.Size = New System.Drawing.Size(101, 23)
        Me.btnClearAllMatches.TabIndex = 13
        Me.btnClearAllMatches.Text = "Clear All Matches"
        Me.btnClearAllMatches.UseVisualStyleBackColor = True
        '
        'chkActionRemoveFileFromFolder
        '
        Me.chkActionRemoveFileFromFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkActionRemoveFileFromFolder.AutoSize = True
        Me.chkActionRemoveFileFromFolder.Checked = True
        Me.chkActionRemoveFileFromFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActionRemoveFileFromFolder.Location = New System.Drawing.Point(379, 340)
        Me.chkActionRemoveFileFromFolder.Name = "chkActionRemoveFileFromFolder"
        Me.chkActionRemoveFileFromFolder.Size = New System.Drawing.Size(193, 17)
        Me.chkActionRemoveFileFromFolder.TabIndex = 18
        Me.chkActionRemoveFileFromFolder.Text = "Remove Software Files From Folder"
        Me.chkActionRemoveFileFromFolder.UseVisualStyleBackColor = True
        '
        'btnMatchSelectedItems
        '
        Me.btnMatchSelectedItems.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnMatchSelectedItems.Location = New System.Drawing.Point(408, 3)
        Me.btnMatchSelectedItems.Name = "btnMatchSelectedItems"
        Me.btnMatchSelectedItems.Size = New System.Drawing.Size(121, 23)
        Me.btnMatchSelectedItems.TabIndex = 7
        Me.btnMatchSelectedItems.Text = "Match Selected Items"
        Me.btnMatchSelectedItems.UseVisualStyleBackColor = True
        '
        'chkActionCopyFileToDevice
        '
        Me.chkActionCopyFileToDevice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkActionCopyFileToDevice.AutoSize = True
        Me.chkActionCopyFileToDevice.Checked = True
        Me.chkActionCopyFileToDevice.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActionCopyFileToDevice.Location = New System.Drawing.Point(379, 317)
        Me.chkActionCopyFileToDevice.Name = "chkActionCopyFileToDevice"
        Me.chkActionCopyFileToDevice.Size = New System.Drawing.Size(172, 17)
        Me.chkActionCopyFileToDevice.TabIndex = 17
        Me.chkActionCopyFileToDevice.Text = "Copy Software Files To Device"
        Me.chkActionCopyFileToDevice.UseVisualStyleBackColor = True
        '
        'btnMatchByRule
        '
        Me.btnMatchByRule.Location = New System.Drawing.Point(318, 41)
        Me.btnMatchByRule.Name = "btnMatchByRule"
        Me.btnMatchByRule.Size = New System.Drawing.Size(93, 23)
        Me.btnMatchByRule.TabIndex = 12
        Me.btnMatchByRule.Text = "Match By Rule"
        Me.btnMatchByRule.UseVisualStyleBackColor = True
        '
        'btnDoActions
        '
        Me.btnDoActions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDoActions.Location = New System.Drawing.Point(655, 357)
        Me.btnDoActions.Name = "btnDoActions"
        Me.btnDoActions.Size = New System.Drawing.Size(79, 23)
        Me.btnDoActions.TabIndex = 14
        Me.btnDoActions.Text = "Copy Files"
        Me.btnDoActions.UseVisualStyleBackColor = True
        '
        'cbxMatchRule
        '
        Me.cbxMatchRule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMatchRule.FormattingEnabled = True
        Me.cbxMatchRule.Location = New System.Drawing.Point(97, 43)
        Me.cbxMatchRule.Name = "cbxMatchRule"
        Me.cbxMatchRule.Size = New System.Drawing.Size(215, 21)
        Me.cbxMatchRule.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Match By Rule:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Propsed Matches"
        '
        'lvMatches
        '
        Me.lvMatches.AlwaysShowSelection = False
        Me.lvMatches.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvMatches.ArrowDownName = ""
        Me.lvMatches.ArrowUpName = ""
        Me.lvMatches.ColumnSortingDisabled = False
        Me.lvMatches.FullRowSelect = True
        Me.lvMatches.HideSelection = False
        Me.lvMatches.LastColumnClicked = -1
        Me.lvMatches.Location = New System.Drawing.Point(7, 70)
        Me.lvMatches.Name = "lvMatches"
        Me.lvMatches.Size = New System.Drawing.Size(854, 241)
        Me.lvMatches.TabIndex = 8
        Me.lvMatches.UseCompatibleStateImageBehavior = False
        Me.lvMatches.View = System.Windows.Forms.View.Details
        '
        'VeltaLiaFormSoftwareFileCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(890, 669)
        Me.Controls.Add(Me.spcOuter)
        Me.Name = "VeltaLiaFormSoftwareFileCopy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Copy Software Files to Devices"
        Me.spcOuter.Panel1.ResumeLayout(False)
        Me.spcOuter.Panel2.ResumeLayout(False)
        Me.spcOuter.Panel2.PerformLayout()
        Me.spcOuter.ResumeLayout(False)
        Me.spcTop.Panel1.ResumeLayout(False)
        Me.spcTop.Panel1.PerformLayout()
        Me.spcTop.Panel2.ResumeLayout(False)
        Me.spcTop.Panel2.PerformLayout()
        Me.spcTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvSourceFiles As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnPopulateSourceFiles As System.Windows.Forms.Button
    Friend WithEvents spcOuter As System.Windows.Forms.SplitContainer
    Friend WithEvents spcTop As System.Windows.Forms.SplitContainer
    Friend WithEvents lvDestinationDevices As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents lvMatches As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents btnPopulateDestinationDevices As System.Windows.Forms.Button
    Friend WithEvents btnMatchSelectedItems As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnMatchByRule As System.Windows.Forms.Button
    Friend WithEvents cbxMatchRule As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnClearAllMatches As System.Windows.Forms.Button
    Friend WithEvents btnDoActions As System.Windows.Forms.Button
    Friend WithEvents chkActionCopyFileToDevice As System.Windows.Forms.CheckBox
    Friend WithEvents chkActionAssociateDeviceWithSystem As System.Windows.Forms.CheckBox
    Friend WithEvents chkActionRemoveFileFromFolder As System.Windows.Forms.CheckBox
    Friend WithEvents btnClearSelectedMatch As System.Windows.Forms.Button
    Friend WithEvents chkShowDevicesWithSoftwareFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkActionOverwriteExistingFiles As System.Windows.Forms.CheckBox
    Friend WithEvents pbAction As System.Windows.Forms.ProgressBar
End Class
End Namespace
