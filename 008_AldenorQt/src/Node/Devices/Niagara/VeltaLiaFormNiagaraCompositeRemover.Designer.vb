Namespace Node.Devices.Niagara
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormNiagaraCompositeRemover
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
        Me.lbxNiagaraDevices = New System.Windows.Forms.CheckedListBox
        Me.btnStart = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkDetailedReport = New System.Windows.Forms.CheckBox
        Me.chkRemoveComposites = New System.Windows.Forms.CheckBox
        Me.chkSaveStations = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtOutput = New System.Windows.Forms.TextBox
        Me.btnToNotepad = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbxNiagaraDevices
        '
        Me.lbxNiagaraDevices.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbxNiagaraDevices.CheckOnClick = True
        Me.lbxNiagaraDevices.FormattingEnabled = True
        Me.lbxNiagaraDevices.Location = New System.Drawing.Point(6, 19)
        Me.lbxNiagaraDevices.Name = "lbxNiagaraDevices"
        Me.lbxNiagaraDevices.Size = New System.Drawing.Size(411, 184)
        Me.lbxNiagaraDevices.TabIndex = 0
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStart.Location = New System.Drawing.Point(598, 489)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkDetailedReport)
        Me.GroupBox1.Controls.Add(Me.chkRemoveComposites)
        Me.GroupBox1.Controls.Add(Me.chkSaveStations)
        Me.GroupBox1.Location = New System.Drawing.Point(441, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 212)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'chkDetailedReport
        '
        Me.chkDetailedReport.AutoSize = True
        Me.chkDetailedReport.Checked = True
        Me.chkDetailedReport.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDetailedReport.Location = New System.Drawing.Point(6, 17)
        Me.chkDetailedReport.Name = "chkDetailedReport"
        Me.chkDetailedReport.Size = New System.Drawing.Size(169, 17)
        Me.chkDetailedReport.TabIndex = 2
        Me.chkDetailedReport.Text = "Show Details in Output Report"
        Me.chkDetailedReport.UseVisualStyleBackColor = True
        '
        'chkRemoveComposites
        '
        Me.chkRemoveComposites.AutoSize = True
        Me.chkRemoveComposites.Checked = True
        Me.chkRemoveComposites.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveComposites.Location = New System.Drawing.Point(6, 40)
        Me.chkRemoveComposites.Name = "chkRemoveComposites"
        Me.chkRemoveComposites.Size = New System.Drawing.Size(187, 17)
        Me.chkRemoveComposites.TabIndex = 1
        Me.chkRemoveComposites.Text = "Remove Composites from Stations"
        Me.chkRemoveComposites.UseVisualStyleBackColor = True
        '
        'chkSaveStations
        '
        Me.chkSaveStations.AutoSize = True
        Me.chkSaveStations.Checked = True
        Me.chkSaveStations.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSaveStations.Location = New System.Drawing.Point(6, 63)
        Me.chkSaveStations.Name = "chkSaveStations"
        Me.chkSaveStations.Size = New System.Drawing.Size(154, 17)
        Me.chkSaveStations.TabIndex = 0
        Me.chkSaveStations.Text = "Save Stations to config.xml"
        Me.chkSaveStations.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.lbxNiagaraDevices)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(423, 212)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Niagara Devices"
        '
        'txtOutput
        '
        Me.txtOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutput.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutput.Location = New System.Drawing.Point(12, 254)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutput.Size = New System.Drawing.Size(661, 227)
        Me.txtOutput.TabIndex = 5
        '
        'btnToNotepad
        '
        Me.btnToNotepad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnToNotepad.Location = New System.Drawing.Point(12, 489)
        Me.btnToNotepad.Name = "btnToNotepad"
        Me.btnToNotepad.Size = New System.Drawing.Size(75, 23)
        Me.btnToNotepad.TabIndex = 6
        Me.btnToNotepad.Text = "To Notepad"
        Me.btnToNotepad.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(12, 228)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(661, 23)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VeltaLiaFormNiagaraCompositeRemover
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(685, 524)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnToNotepad)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnStart)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormNiagaraCompositeRemover"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Niagara Composite Remover"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbxNiagaraDevices As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkRemoveComposites As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveStations As System.Windows.Forms.CheckBox
    Friend WithEvents chkDetailedReport As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents btnToNotepad As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
End Namespace
