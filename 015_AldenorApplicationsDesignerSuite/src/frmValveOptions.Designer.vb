<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValveOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmValveOptions))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbpPreferences = New System.Windows.Forms.TabPage
        Me.grpPreferredParts = New System.Windows.Forms.GroupBox
        Me.btnPreferredParts = New System.Windows.Forms.Button
        Me.lblPreferredParts = New System.Windows.Forms.Label
        Me.grpColumnDisplayOrder = New System.Windows.Forms.GroupBox
        Me.btnColumnOrder = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.fnbPdfPath = New Aldenor.IO.FolderNameBrowser
        Me.fnbValveSchedule = New Aldenor.IO.FileNameBrowser
        Me.nudMultiplier = New System.Windows.Forms.NumericUpDown
        Me.lblPriceMultiplier = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tbpPreferences.SuspendLayout()
        Me.grpPreferredParts.SuspendLayout()
        Me.grpColumnDisplayOrder.SuspendLayout()
        CType(Me.nudMultiplier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpPreferences)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(633, 327)
        Me.TabControl1.TabIndex = 0
        '
        'tbpPreferences
        '
        Me.tbpPreferences.Controls.Add(Me.grpPreferredParts)
        Me.tbpPreferences.Controls.Add(Me.grpColumnDisplayOrder)
        Me.tbpPreferences.Controls.Add(Me.fnbPdfPath)
        Me.tbpPreferences.Controls.Add(Me.fnbValveSchedule)
        Me.tbpPreferences.Controls.Add(Me.nudMultiplier)
        Me.tbpPreferences.Controls.Add(Me.lblPriceMultiplier)
        Me.tbpPreferences.Location = New System.Drawing.Point(4, 22)
        Me.tbpPreferences.Name = "tbpPreferences"
        Me.tbpPreferences.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpPreferences.Size = New System.Drawing.Size(625, 301)
        Me.tbpPreferences.TabIndex = 0
        Me.tbpPreferences.Text = "Setup and Configuration"
        Me.tbpPreferences.UseVisualStyleBackColor = True
        '
        'grpPreferredParts
        '
        Me.grpPreferredParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpPreferredParts.Controls.Add(Me.btnPreferredParts)
        Me.grpPreferredParts.Controls.Add(Me.lblPreferredParts)
        Me.grpPreferredParts.Location = New System.Drawing.Point(9, 207)
        Me.grpPreferredParts.Name = "grpPreferredParts"
        Me.grpPreferredParts.Size = New System.Drawing.Size(421, 83)
        Me.grpPreferredParts.TabIndex = 6
        Me.grpPreferredParts.TabStop = False
        Me.grpPreferredParts.Text = "Preferred Parts List"
        '
        'btnPreferredParts
        '
        Me.btnPreferredParts.Location = New System.Drawing.Point(255, 48)
        Me.btnPreferredParts.Name = "btnPreferredParts"
        Me.btnPreferredParts.Size = New System.Drawing.Size(160, 23)
        Me.btnPreferredParts.TabIndex = 4
        Me.btnPreferredParts.Text = "Edit Preferred Parts List..."
        Me.btnPreferredParts.UseVisualStyleBackColor = True
        '
        'lblPreferredParts
        '
        Me.lblPreferredParts.Location = New System.Drawing.Point(6, 18)
        Me.lblPreferredParts.Name = "lblPreferredParts"
        Me.lblPreferredParts.Size = New System.Drawing.Size(411, 40)
        Me.lblPreferredParts.TabIndex = 5
        Me.lblPreferredParts.Text = "You can flag certain parts as ""preferred"", making them easier to find by checking " & _
            "the ""Show Only Preferred Parts"" checkbox."
        '
        'grpColumnDisplayOrder
        '
        Me.grpColumnDisplayOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpColumnDisplayOrder.Controls.Add(Me.btnColumnOrder)
        Me.grpColumnDisplayOrder.Controls.Add(Me.Label1)
        Me.grpColumnDisplayOrder.Location = New System.Drawing.Point(9, 109)
        Me.grpColumnDisplayOrder.Name = "grpColumnDisplayOrder"
        Me.grpColumnDisplayOrder.Size = New System.Drawing.Size(421, 83)
        Me.grpColumnDisplayOrder.TabIndex = 5
        Me.grpColumnDisplayOrder.TabStop = False
        Me.grpColumnDisplayOrder.Text = "Column Display Order"
        '
        'btnColumnOrder
        '
        Me.btnColumnOrder.Location = New System.Drawing.Point(255, 48)
        Me.btnColumnOrder.Name = "btnColumnOrder"
        Me.btnColumnOrder.Size = New System.Drawing.Size(160, 23)
        Me.btnColumnOrder.TabIndex = 4
        Me.btnColumnOrder.Text = "Edit Column Display Order..."
        Me.btnColumnOrder.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(411, 40)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "You can select which columns of information are displayed for each set of parts, a" & _
            "nd in which order they are displayed."
        '
        'fnbPdfPath
        '
        Me.fnbPdfPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbPdfPath.DefaultRootFolderName = ""
        Me.fnbPdfPath.FolderName = ""
        Me.fnbPdfPath.LabelText = "PDF File Path:"
        Me.fnbPdfPath.Location = New System.Drawing.Point(6, 43)
        Me.fnbPdfPath.Name = "fnbPdfPath"
        Me.fnbPdfPath.OpenDialogTitle = "Select a Folder"
        Me.fnbPdfPath.Size = New System.Drawing.Size(613, 24)
        Me.fnbPdfPath.TabIndex = 3
        '
        'fnbValveSchedule
        '
        Me.fnbValveSchedule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbValveSchedule.CheckFileExists = True
        Me.fnbValveSchedule.FileName = ""
        Me.fnbValveSchedule.FolderName = ""
        Me.fnbValveSchedule.LabelText = "Valve Schedule Template:"
        Me.fnbValveSchedule.Location = New System.Drawing.Point(6, 73)
        Me.fnbValveSchedule.Name = "fnbValveSchedule"
        Me.fnbValveSchedule.OpenDialogFilter = "Excel Files (*.xls)|*.xls"
        Me.fnbValveSchedule.OpenDialogTitle = "Select a Valve Schedule Template FIle"
        Me.fnbValveSchedule.Size = New System.Drawing.Size(613, 24)
        Me.fnbValveSchedule.TabIndex = 2
        '
        'nudMultiplier
        '
        Me.nudMultiplier.DecimalPlaces = 2
        Me.nudMultiplier.Location = New System.Drawing.Point(114, 17)
        Me.nudMultiplier.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudMultiplier.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMultiplier.Name = "nudMultiplier"
        Me.nudMultiplier.Size = New System.Drawing.Size(55, 20)
        Me.nudMultiplier.TabIndex = 1
        Me.nudMultiplier.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'lblPriceMultiplier
        '
        Me.lblPriceMultiplier.AutoSize = True
        Me.lblPriceMultiplier.Location = New System.Drawing.Point(13, 19)
        Me.lblPriceMultiplier.Name = "lblPriceMultiplier"
        Me.lblPriceMultiplier.Size = New System.Drawing.Size(95, 13)
        Me.lblPriceMultiplier.TabIndex = 0
        Me.lblPriceMultiplier.Text = "Price Multiplier (%):"
        Me.lblPriceMultiplier.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(570, 345)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(489, 345)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmValveOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(657, 380)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmValveOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.TabControl1.ResumeLayout(False)
        Me.tbpPreferences.ResumeLayout(False)
        Me.tbpPreferences.PerformLayout()
        Me.grpPreferredParts.ResumeLayout(False)
        Me.grpColumnDisplayOrder.ResumeLayout(False)
        CType(Me.nudMultiplier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbpPreferences As System.Windows.Forms.TabPage
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents fnbValveSchedule As Aldenor.IO.FileNameBrowser
    Friend WithEvents nudMultiplier As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPriceMultiplier As System.Windows.Forms.Label
    Friend WithEvents fnbPdfPath As Aldenor.IO.FolderNameBrowser
    Friend WithEvents btnColumnOrder As System.Windows.Forms.Button
    Friend WithEvents grpColumnDisplayOrder As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpPreferredParts As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreferredParts As System.Windows.Forms.Button
    Friend WithEvents lblPreferredParts As System.Windows.Forms.Label
End Class
