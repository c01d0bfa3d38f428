<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSqlServerUtilities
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxConnectionString = New System.Windows.Forms.ComboBox()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.lbxTables = New System.Windows.Forms.CheckedListBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tbpTables = New System.Windows.Forms.TabPage()
        Me.tbpViews = New System.Windows.Forms.TabPage()
        Me.lbxViews = New System.Windows.Forms.CheckedListBox()
        Me.btnDocumentToExcel = New System.Windows.Forms.Button()
        Me.btnCreateFunctions = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkCreateFuncAddRow = New System.Windows.Forms.CheckBox()
        Me.chkCreateFuncGetEmptyDataTable = New System.Windows.Forms.CheckBox()
        Me.txtOutput = New System.Windows.Forms.TextBox()
        Me.btnGenerateQtNodeInputList = New System.Windows.Forms.Button()
        Me.btnDependencyGraph = New System.Windows.Forms.Button()
        Me.btnToNotepad = New System.Windows.Forms.Button()
        Me.btnRefereshDependencies = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tbpTables.SuspendLayout()
        Me.tbpViews.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Connection String:"
        '
        'cbxConnectionString
        '
        Me.cbxConnectionString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxConnectionString.FormattingEnabled = True
        Me.cbxConnectionString.Location = New System.Drawing.Point(112, 6)
        Me.cbxConnectionString.Name = "cbxConnectionString"
        Me.cbxConnectionString.Size = New System.Drawing.Size(464, 21)
        Me.cbxConnectionString.TabIndex = 1
        '
        'btnConnect
        '
        Me.btnConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConnect.Location = New System.Drawing.Point(582, 6)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(75, 23)
        Me.btnConnect.TabIndex = 2
        Me.btnConnect.Text = "Connect"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'lbxTables
        '
        Me.lbxTables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxTables.CheckOnClick = True
        Me.lbxTables.FormattingEnabled = True
        Me.lbxTables.Location = New System.Drawing.Point(6, 6)
        Me.lbxTables.Name = "lbxTables"
        Me.lbxTables.Size = New System.Drawing.Size(322, 259)
        Me.lbxTables.TabIndex = 3
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpTables)
        Me.TabControl1.Controls.Add(Me.tbpViews)
        Me.TabControl1.Location = New System.Drawing.Point(12, 33)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(393, 309)
        Me.TabControl1.TabIndex = 0
        '
        'tbpTables
        '
        Me.tbpTables.Controls.Add(Me.lbxTables)
        Me.tbpTables.Location = New System.Drawing.Point(4, 22)
        Me.tbpTables.Name = "tbpTables"
        Me.tbpTables.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpTables.Size = New System.Drawing.Size(385, 283)
        Me.tbpTables.TabIndex = 0
        Me.tbpTables.Text = "Tables"
        Me.tbpTables.UseVisualStyleBackColor = True
        '
        'tbpViews
        '
        Me.tbpViews.Controls.Add(Me.lbxViews)
        Me.tbpViews.Location = New System.Drawing.Point(4, 22)
        Me.tbpViews.Name = "tbpViews"
        Me.tbpViews.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpViews.Size = New System.Drawing.Size(385, 283)
        Me.tbpViews.TabIndex = 1
        Me.tbpViews.Text = "Views"
        Me.tbpViews.UseVisualStyleBackColor = True
        '
        'lbxViews
        '
        Me.lbxViews.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxViews.CheckOnClick = True
        Me.lbxViews.FormattingEnabled = True
        Me.lbxViews.Location = New System.Drawing.Point(6, 12)
        Me.lbxViews.Name = "lbxViews"
        Me.lbxViews.Size = New System.Drawing.Size(365, 259)
        Me.lbxViews.TabIndex = 4
        '
        'btnDocumentToExcel
        '
        Me.btnDocumentToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDocumentToExcel.Location = New System.Drawing.Point(411, 55)
        Me.btnDocumentToExcel.Name = "btnDocumentToExcel"
        Me.btnDocumentToExcel.Size = New System.Drawing.Size(143, 23)
        Me.btnDocumentToExcel.TabIndex = 3
        Me.btnDocumentToExcel.Text = "Document to Excel"
        Me.btnDocumentToExcel.UseVisualStyleBackColor = True
        '
        'btnCreateFunctions
        '
        Me.btnCreateFunctions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCreateFunctions.Location = New System.Drawing.Point(9, 98)
        Me.btnCreateFunctions.Name = "btnCreateFunctions"
        Me.btnCreateFunctions.Size = New System.Drawing.Size(104, 23)
        Me.btnCreateFunctions.TabIndex = 4
        Me.btnCreateFunctions.Text = "Create Functions"
        Me.btnCreateFunctions.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkCreateFuncAddRow)
        Me.GroupBox1.Controls.Add(Me.chkCreateFuncGetEmptyDataTable)
        Me.GroupBox1.Controls.Add(Me.btnCreateFunctions)
        Me.GroupBox1.Location = New System.Drawing.Point(411, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 127)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Create VB Functions"
        '
        'chkCreateFuncAddRow
        '
        Me.chkCreateFuncAddRow.AutoSize = True
        Me.chkCreateFuncAddRow.Checked = True
        Me.chkCreateFuncAddRow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateFuncAddRow.Location = New System.Drawing.Point(9, 42)
        Me.chkCreateFuncAddRow.Name = "chkCreateFuncAddRow"
        Me.chkCreateFuncAddRow.Size = New System.Drawing.Size(79, 17)
        Me.chkCreateFuncAddRow.TabIndex = 5
        Me.chkCreateFuncAddRow.Text = "AddRow ( )"
        Me.chkCreateFuncAddRow.UseVisualStyleBackColor = True
        '
        'chkCreateFuncGetEmptyDataTable
        '
        Me.chkCreateFuncGetEmptyDataTable.AutoSize = True
        Me.chkCreateFuncGetEmptyDataTable.Checked = True
        Me.chkCreateFuncGetEmptyDataTable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateFuncGetEmptyDataTable.Location = New System.Drawing.Point(9, 19)
        Me.chkCreateFuncGetEmptyDataTable.Name = "chkCreateFuncGetEmptyDataTable"
        Me.chkCreateFuncGetEmptyDataTable.Size = New System.Drawing.Size(134, 17)
        Me.chkCreateFuncGetEmptyDataTable.TabIndex = 0
        Me.chkCreateFuncGetEmptyDataTable.Text = "GetEmptyDataTable ( )"
        Me.chkCreateFuncGetEmptyDataTable.UseVisualStyleBackColor = True
        '
        'txtOutput
        '
        Me.txtOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutput.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutput.Location = New System.Drawing.Point(12, 350)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOutput.Size = New System.Drawing.Size(645, 141)
        Me.txtOutput.TabIndex = 6
        '
        'btnGenerateQtNodeInputList
        '
        Me.btnGenerateQtNodeInputList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGenerateQtNodeInputList.Location = New System.Drawing.Point(411, 228)
        Me.btnGenerateQtNodeInputList.Name = "btnGenerateQtNodeInputList"
        Me.btnGenerateQtNodeInputList.Size = New System.Drawing.Size(166, 23)
        Me.btnGenerateQtNodeInputList.TabIndex = 7
        Me.btnGenerateQtNodeInputList.Text = "Generate QtNode Input List"
        Me.btnGenerateQtNodeInputList.UseVisualStyleBackColor = True
        '
        'btnDependencyGraph
        '
        Me.btnDependencyGraph.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDependencyGraph.Location = New System.Drawing.Point(411, 315)
        Me.btnDependencyGraph.Name = "btnDependencyGraph"
        Me.btnDependencyGraph.Size = New System.Drawing.Size(217, 23)
        Me.btnDependencyGraph.TabIndex = 8
        Me.btnDependencyGraph.Text = "Generate View Dependenies Graph"
        Me.btnDependencyGraph.UseVisualStyleBackColor = True
        '
        'btnToNotepad
        '
        Me.btnToNotepad.Location = New System.Drawing.Point(12, 502)
        Me.btnToNotepad.Name = "btnToNotepad"
        Me.btnToNotepad.Size = New System.Drawing.Size(75, 23)
        Me.btnToNotepad.TabIndex = 9
        Me.btnToNotepad.Text = "To Notepad"
        Me.btnToNotepad.UseVisualStyleBackColor = True
        '
        'btnRefereshDependencies
        '
        Me.btnRefereshDependencies.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefereshDependencies.Location = New System.Drawing.Point(411, 286)
        Me.btnRefereshDependencies.Name = "btnRefereshDependencies"
        Me.btnRefereshDependencies.Size = New System.Drawing.Size(217, 23)
        Me.btnRefereshDependencies.TabIndex = 10
        Me.btnRefereshDependencies.Text = "Refresh View Dependencies"
        Me.btnRefereshDependencies.UseVisualStyleBackColor = True
        '
        'frmSqlServerUtilities
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(669, 537)
        Me.Controls.Add(Me.btnRefereshDependencies)
        Me.Controls.Add(Me.btnToNotepad)
        Me.Controls.Add(Me.btnDependencyGraph)
        Me.Controls.Add(Me.btnGenerateQtNodeInputList)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnDocumentToExcel)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnConnect)
        Me.Controls.Add(Me.cbxConnectionString)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmSqlServerUtilities"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Server Utilities"
        Me.TabControl1.ResumeLayout(False)
        Me.tbpTables.ResumeLayout(False)
        Me.tbpViews.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxConnectionString As System.Windows.Forms.ComboBox
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents lbxTables As CheckedListBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents tbpTables As TabPage
    Friend WithEvents tbpViews As TabPage
    Friend WithEvents lbxViews As CheckedListBox
    Friend WithEvents btnDocumentToExcel As Button
    Friend WithEvents btnCreateFunctions As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkCreateFuncGetEmptyDataTable As CheckBox
    Friend WithEvents txtOutput As TextBox
    Friend WithEvents chkCreateFuncAddRow As CheckBox
    Friend WithEvents btnGenerateQtNodeInputList As Button
    Friend WithEvents btnDependencyGraph As Button
    Friend WithEvents btnToNotepad As Button
    Friend WithEvents btnRefereshDependencies As Button
End Class
