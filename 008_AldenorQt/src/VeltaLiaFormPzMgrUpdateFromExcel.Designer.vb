<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormPzMgrUpdateFromExcel
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> _
   Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnUpdateTable = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.lbxColumnsToPreview = New System.Windows.Forms.CheckedListBox
        Me.btnGeneratePreview = New System.Windows.Forms.Button
        Me.txtPrimaryKey = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnGetColumnList = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbxImportToTableName = New System.Windows.Forms.ComboBox
        Me.lbxColumnsToImport = New System.Windows.Forms.CheckedListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbxUpdateFromWorksheetName = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtOutput = New System.Windows.Forms.TextBox
        Me.txtStatus = New System.Windows.Forms.TextBox
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.chkOnlyPreviewChangedRecords = New System.Windows.Forms.CheckBox
        Me.chkOnlyShowSqlStatements = New System.Windows.Forms.CheckBox
        Me.fnbUpdateFromWorkbook = New Aldenor.IO.FileNameBrowser
        Me.SuspendLayout()
        '
        'btnUpdateTable
        '
        Me.btnUpdateTable.Enabled = False
        Me.btnUpdateTable.Location = New System.Drawing.Point(13, 347)
        Me.btnUpdateTable.Name = "btnUpdateTable"
        Me.btnUpdateTable.Size = New System.Drawing.Size(122, 23)
        Me.btnUpdateTable.TabIndex = 33
        Me.btnUpdateTable.Text = "Update Table"
        Me.btnUpdateTable.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(270, 154)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Columns to Update:"
        '
        'lbxColumnsToPreview
        '
        Me.lbxColumnsToPreview.CheckOnClick = True
        Me.lbxColumnsToPreview.FormattingEnabled = True
        Me.lbxColumnsToPreview.Location = New System.Drawing.Point(13, 173)
        Me.lbxColumnsToPreview.Name = "lbxColumnsToPreview"
        Me.lbxColumnsToPreview.Size = New System.Drawing.Size(254, 139)
        Me.lbxColumnsToPreview.TabIndex = 31
        '
        'btnGeneratePreview
        '
        Me.btnGeneratePreview.Enabled = False
        Me.btnGeneratePreview.Location = New System.Drawing.Point(12, 318)
        Me.btnGeneratePreview.Name = "btnGeneratePreview"
        Me.btnGeneratePreview.Size = New System.Drawing.Size(122, 23)
        Me.btnGeneratePreview.TabIndex = 30
        Me.btnGeneratePreview.Text = "Generate Preview"
        Me.btnGeneratePreview.UseVisualStyleBackColor = True
        '
        'txtPrimaryKey
        '
        Me.txtPrimaryKey.Location = New System.Drawing.Point(128, 96)
        Me.txtPrimaryKey.Name = "txtPrimaryKey"
        Me.txtPrimaryKey.ReadOnly = True
        Me.txtPrimaryKey.Size = New System.Drawing.Size(186, 20)
        Me.txtPrimaryKey.TabIndex = 29
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(57, 99)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Primary Key:"
        '
        'btnGetColumnList
        '
        Me.btnGetColumnList.Location = New System.Drawing.Point(344, 94)
        Me.btnGetColumnList.Name = "btnGetColumnList"
        Me.btnGetColumnList.Size = New System.Drawing.Size(109, 23)
        Me.btnGetColumnList.TabIndex = 27
        Me.btnGetColumnList.Text = "Get Column List"
        Me.btnGetColumnList.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 154)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 13)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Columns to Preview:"
        '
        'cbxImportToTableName
        '
        Me.cbxImportToTableName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxImportToTableName.FormattingEnabled = True
        Me.cbxImportToTableName.Location = New System.Drawing.Point(128, 69)
        Me.cbxImportToTableName.Name = "cbxImportToTableName"
        Me.cbxImportToTableName.Size = New System.Drawing.Size(186, 21)
        Me.cbxImportToTableName.TabIndex = 24
        '
        'lbxColumnsToImport
        '
        Me.lbxColumnsToImport.CheckOnClick = True
        Me.lbxColumnsToImport.FormattingEnabled = True
        Me.lbxColumnsToImport.Location = New System.Drawing.Point(273, 173)
        Me.lbxColumnsToImport.Name = "lbxColumnsToImport"
        Me.lbxColumnsToImport.Size = New System.Drawing.Size(254, 139)
        Me.lbxColumnsToImport.TabIndex = 23
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Import to Table Name:"
        '
        'cbxUpdateFromWorksheetName
        '
        Me.cbxUpdateFromWorksheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxUpdateFromWorksheetName.FormattingEnabled = True
        Me.cbxUpdateFromWorksheetName.Location = New System.Drawing.Point(128, 42)
        Me.cbxUpdateFromWorksheetName.Name = "cbxUpdateFromWorksheetName"
        Me.cbxUpdateFromWorksheetName.Size = New System.Drawing.Size(186, 21)
        Me.cbxUpdateFromWorksheetName.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Worksheet Name:"
        '
        'txtOutput
        '
        Me.txtOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutput.Location = New System.Drawing.Point(12, 405)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOutput.Size = New System.Drawing.Size(620, 93)
        Me.txtOutput.TabIndex = 36
        '
        'txtStatus
        '
        Me.txtStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStatus.Location = New System.Drawing.Point(12, 504)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.Size = New System.Drawing.Size(620, 20)
        Me.txtStatus.TabIndex = 35
        '
        'pbStatus
        '
        Me.pbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStatus.Location = New System.Drawing.Point(11, 530)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(621, 17)
        Me.pbStatus.TabIndex = 34
        '
        'chkOnlyPreviewChangedRecords
        '
        Me.chkOnlyPreviewChangedRecords.AutoSize = True
        Me.chkOnlyPreviewChangedRecords.Location = New System.Drawing.Point(140, 322)
        Me.chkOnlyPreviewChangedRecords.Name = "chkOnlyPreviewChangedRecords"
        Me.chkOnlyPreviewChangedRecords.Size = New System.Drawing.Size(220, 17)
        Me.chkOnlyPreviewChangedRecords.TabIndex = 39
        Me.chkOnlyPreviewChangedRecords.Text = "Only show records with changes or errors"
        Me.chkOnlyPreviewChangedRecords.UseVisualStyleBackColor = True
        '
        'chkOnlyShowSqlStatements
        '
        Me.chkOnlyShowSqlStatements.AutoSize = True
        Me.chkOnlyShowSqlStatements.Checked = True
        Me.chkOnlyShowSqlStatements.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnlyShowSqlStatements.Location = New System.Drawing.Point(140, 351)
        Me.chkOnlyShowSqlStatements.Name = "chkOnlyShowSqlStatements"
        Me.chkOnlyShowSqlStatements.Size = New System.Drawing.Size(168, 17)
        Me.chkOnlyShowSqlStatements.TabIndex = 40
        Me.chkOnlyShowSqlStatements.Text = "Preview SQL Statements Only"
        Me.chkOnlyShowSqlStatements.UseVisualStyleBackColor = True
        '
        'fnbUpdateFromWorkbook
        '
        Me.fnbUpdateFromWorkbook.AllowDirectEntry = False
        Me.fnbUpdateFromWorkbook.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbUpdateFromWorkbook.CheckFileExists = True
        Me.fnbUpdateFromWorkbook.FileName = ""
        Me.fnbUpdateFromWorkbook.FolderName = ""
        Me.fnbUpdateFromWorkbook.LabelText = "Workbook File Name:"
        Me.fnbUpdateFromWorkbook.Location = New System.Drawing.Point(12, 12)
        Me.fnbUpdateFromWorkbook.Name = "fnbUpdateFromWorkbook"
        Me.fnbUpdateFromWorkbook.OpenDialogFilter = "All Files (*.xls)|*.xls"
        Me.fnbUpdateFromWorkbook.OpenDialogTitle = "Select a File"
        Me.fnbUpdateFromWorkbook.Size = New System.Drawing.Size(621, 24)
        Me.fnbUpdateFromWorkbook.TabIndex = 19
        '
        'VeltaLiaFormPzMgrUpdateFromExcel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 557)
        Me.Controls.Add(Me.chkOnlyShowSqlStatements)
        Me.Controls.Add(Me.chkOnlyPreviewChangedRecords)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.pbStatus)
        Me.Controls.Add(Me.btnUpdateTable)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lbxColumnsToPreview)
        Me.Controls.Add(Me.btnGeneratePreview)
        Me.Controls.Add(Me.txtPrimaryKey)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnGetColumnList)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbxImportToTableName)
        Me.Controls.Add(Me.lbxColumnsToImport)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbxUpdateFromWorksheetName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.fnbUpdateFromWorkbook)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(548, 591)
        Me.Name = "VeltaLiaFormPzMgrUpdateFromExcel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Manager - Update from Excel"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnUpdateTable As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbxColumnsToPreview As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnGeneratePreview As System.Windows.Forms.Button
    Friend WithEvents txtPrimaryKey As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnGetColumnList As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbxImportToTableName As System.Windows.Forms.ComboBox
    Friend WithEvents lbxColumnsToImport As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxUpdateFromWorksheetName As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fnbUpdateFromWorkbook As Aldenor.IO.FileNameBrowser
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents chkOnlyPreviewChangedRecords As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnlyShowSqlStatements As System.Windows.Forms.CheckBox
#End Region
End Class
