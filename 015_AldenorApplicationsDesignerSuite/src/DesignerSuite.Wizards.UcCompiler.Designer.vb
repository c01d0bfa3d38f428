<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DsUcCompilerForm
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
        Me.lbxControllerParts = New System.Windows.Forms.CheckedListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.btnUnselectAll = New System.Windows.Forms.Button
        Me.btnStartVisio = New System.Windows.Forms.Button
        Me.btnCreateOneShape = New System.Windows.Forms.Button
        Me.btnCreateDataTables = New System.Windows.Forms.Button
        Me.pbStatusDt1 = New System.Windows.Forms.ProgressBar
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnCreateShapes2 = New System.Windows.Forms.Button
        Me.chkCreatePanelDevices = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnCreateShapes = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkClearExistingRecords = New System.Windows.Forms.CheckBox
        Me.pbStatusDt2 = New System.Windows.Forms.ProgressBar
        Me.chkClearExistingMasters = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbxControllerParts
        '
        Me.lbxControllerParts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbxControllerParts.CheckOnClick = True
        Me.lbxControllerParts.FormattingEnabled = True
        Me.lbxControllerParts.Location = New System.Drawing.Point(12, 28)
        Me.lbxControllerParts.Name = "lbxControllerParts"
        Me.lbxControllerParts.Size = New System.Drawing.Size(223, 349)
        Me.lbxControllerParts.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Controller Parts"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.Location = New System.Drawing.Point(12, 395)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 2
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnUnselectAll
        '
        Me.btnUnselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnselectAll.Location = New System.Drawing.Point(93, 395)
        Me.btnUnselectAll.Name = "btnUnselectAll"
        Me.btnUnselectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnUnselectAll.TabIndex = 3
        Me.btnUnselectAll.Text = "Unselect All"
        Me.btnUnselectAll.UseVisualStyleBackColor = True
        '
        'btnStartVisio
        '
        Me.btnStartVisio.Location = New System.Drawing.Point(404, 395)
        Me.btnStartVisio.Name = "btnStartVisio"
        Me.btnStartVisio.Size = New System.Drawing.Size(107, 23)
        Me.btnStartVisio.TabIndex = 4
        Me.btnStartVisio.Text = "Find Visio..."
        Me.btnStartVisio.UseVisualStyleBackColor = True
        Me.btnStartVisio.Visible = False
        '
        'btnCreateOneShape
        '
        Me.btnCreateOneShape.Enabled = False
        Me.btnCreateOneShape.Location = New System.Drawing.Point(19, 29)
        Me.btnCreateOneShape.Name = "btnCreateOneShape"
        Me.btnCreateOneShape.Size = New System.Drawing.Size(154, 23)
        Me.btnCreateOneShape.TabIndex = 5
        Me.btnCreateOneShape.Text = "Create Single Shape"
        Me.btnCreateOneShape.UseVisualStyleBackColor = True
        '
        'btnCreateDataTables
        '
        Me.btnCreateDataTables.Location = New System.Drawing.Point(10, 33)
        Me.btnCreateDataTables.Name = "btnCreateDataTables"
        Me.btnCreateDataTables.Size = New System.Drawing.Size(135, 23)
        Me.btnCreateDataTables.TabIndex = 6
        Me.btnCreateDataTables.Text = "Generate Data Tables"
        Me.btnCreateDataTables.UseVisualStyleBackColor = True
        '
        'pbStatusDt1
        '
        Me.pbStatusDt1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStatusDt1.Location = New System.Drawing.Point(10, 73)
        Me.pbStatusDt1.Name = "pbStatusDt1"
        Me.pbStatusDt1.Size = New System.Drawing.Size(544, 17)
        Me.pbStatusDt1.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkClearExistingMasters)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.btnCreateShapes2)
        Me.GroupBox1.Controls.Add(Me.chkCreatePanelDevices)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.btnCreateShapes)
        Me.GroupBox1.Controls.Add(Me.btnCreateOneShape)
        Me.GroupBox1.Location = New System.Drawing.Point(251, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(560, 219)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Build Stencil"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(179, 153)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(344, 21)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "New Version - Have any Visio file Open"
        '
        'btnCreateShapes2
        '
        Me.btnCreateShapes2.Location = New System.Drawing.Point(19, 151)
        Me.btnCreateShapes2.Name = "btnCreateShapes2"
        Me.btnCreateShapes2.Size = New System.Drawing.Size(154, 23)
        Me.btnCreateShapes2.TabIndex = 12
        Me.btnCreateShapes2.Text = "Create Masters into Stencil"
        Me.btnCreateShapes2.UseVisualStyleBackColor = True
        '
        'chkCreatePanelDevices
        '
        Me.chkCreatePanelDevices.AutoSize = True
        Me.chkCreatePanelDevices.Location = New System.Drawing.Point(51, 117)
        Me.chkCreatePanelDevices.Name = "chkCreatePanelDevices"
        Me.chkCreatePanelDevices.Size = New System.Drawing.Size(167, 17)
        Me.chkCreatePanelDevices.TabIndex = 11
        Me.chkCreatePanelDevices.Text = "Create Panel Device Versions"
        Me.chkCreatePanelDevices.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(179, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(344, 36)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Will automatically go to Universal Controller project and open Compiler.vsd"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(179, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(344, 49)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Open the Universal Controller DS project; open the Single Tester.vsd file; select" & _
            " the shape to use as the base."
        '
        'btnCreateShapes
        '
        Me.btnCreateShapes.Enabled = False
        Me.btnCreateShapes.Location = New System.Drawing.Point(19, 78)
        Me.btnCreateShapes.Name = "btnCreateShapes"
        Me.btnCreateShapes.Size = New System.Drawing.Size(154, 23)
        Me.btnCreateShapes.TabIndex = 6
        Me.btnCreateShapes.Text = "Create Masters into Stencil"
        Me.btnCreateShapes.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.chkClearExistingRecords)
        Me.GroupBox2.Controls.Add(Me.pbStatusDt2)
        Me.GroupBox2.Controls.Add(Me.pbStatusDt1)
        Me.GroupBox2.Controls.Add(Me.btnCreateDataTables)
        Me.GroupBox2.Location = New System.Drawing.Point(251, 249)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(560, 128)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Pz Engineering Data Tables"
        '
        'chkClearExistingRecords
        '
        Me.chkClearExistingRecords.AutoSize = True
        Me.chkClearExistingRecords.Location = New System.Drawing.Point(200, 37)
        Me.chkClearExistingRecords.Name = "chkClearExistingRecords"
        Me.chkClearExistingRecords.Size = New System.Drawing.Size(132, 17)
        Me.chkClearExistingRecords.TabIndex = 9
        Me.chkClearExistingRecords.Text = "Clear Existing Records"
        Me.chkClearExistingRecords.UseVisualStyleBackColor = True
        '
        'pbStatusDt2
        '
        Me.pbStatusDt2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStatusDt2.Location = New System.Drawing.Point(10, 96)
        Me.pbStatusDt2.Name = "pbStatusDt2"
        Me.pbStatusDt2.Size = New System.Drawing.Size(544, 17)
        Me.pbStatusDt2.TabIndex = 8
        '
        'chkClearExistingMasters
        '
        Me.chkClearExistingMasters.AutoSize = True
        Me.chkClearExistingMasters.Location = New System.Drawing.Point(182, 177)
        Me.chkClearExistingMasters.Name = "chkClearExistingMasters"
        Me.chkClearExistingMasters.Size = New System.Drawing.Size(187, 17)
        Me.chkClearExistingMasters.TabIndex = 14
        Me.chkClearExistingMasters.Text = "Delete Existing Masters in Stencils"
        Me.chkClearExistingMasters.UseVisualStyleBackColor = True
        '
        'DsUcCompilerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(823, 430)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnStartVisio)
        Me.Controls.Add(Me.btnUnselectAll)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbxControllerParts)
        Me.Name = "DsUcCompilerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Universal Controller Compiler"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbxControllerParts As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnUnselectAll As System.Windows.Forms.Button
    Friend WithEvents btnStartVisio As System.Windows.Forms.Button
    Friend WithEvents btnCreateOneShape As System.Windows.Forms.Button
    Friend WithEvents btnCreateDataTables As System.Windows.Forms.Button
    Friend WithEvents pbStatusDt1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pbStatusDt2 As System.Windows.Forms.ProgressBar
    Friend WithEvents chkClearExistingRecords As System.Windows.Forms.CheckBox
    Friend WithEvents btnCreateShapes As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkCreatePanelDevices As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCreateShapes2 As System.Windows.Forms.Button
    Friend WithEvents chkClearExistingMasters As System.Windows.Forms.CheckBox
End Class
