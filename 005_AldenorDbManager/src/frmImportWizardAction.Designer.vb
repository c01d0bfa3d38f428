Partial Class frmImportWizardAction
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents txtSqlQuery As System.Windows.Forms.TextBox
    Friend WithEvents cbxTableName As System.Windows.Forms.ComboBox
    Friend WithEvents txtActionName As Aldenor.IO.LabeledTextBox
    Friend WithEvents txtActionType As Aldenor.IO.LabeledTextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optQueryTypeTable As System.Windows.Forms.RadioButton
    Friend WithEvents optQueryTypeSql As System.Windows.Forms.RadioButton
    Friend WithEvents cbxDatabaseFile As System.Windows.Forms.ComboBox
    Friend WithEvents grpImportFrom As System.Windows.Forms.GroupBox
    Friend WithEvents colIncluded As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFieldName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDataType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtFieldsListViewEditField As System.Windows.Forms.TextBox
    Friend WithEvents colSourceFields As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnTestQuery As System.Windows.Forms.Button
    Friend WithEvents lblQueryResults As System.Windows.Forms.Label
    Friend WithEvents btnOpenDatabaseFile As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents grpFields As System.Windows.Forms.GroupBox
    Protected WithEvents lvxFields As Aldenor.Windows.Forms.Controls.ListViewEx
    Protected WithEvents lvSourceFields As System.Windows.Forms.ListView
    Protected WithEvents btnCopySourceFieldToValue As System.Windows.Forms.Button
    Friend WithEvents grpOtherFieldProperties As System.Windows.Forms.GroupBox
    Friend WithEvents btnShowPropertyValueList As System.Windows.Forms.Button
    Friend WithEvents optEnumAsText As System.Windows.Forms.RadioButton
    Friend WithEvents optEnumAsInteger As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents btnOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpImportFrom = New System.Windows.Forms.GroupBox()
        Me.btnOpenDatabaseFile = New System.Windows.Forms.Button()
        Me.lblQueryResults = New System.Windows.Forms.Label()
        Me.btnTestQuery = New System.Windows.Forms.Button()
        Me.optQueryTypeSql = New System.Windows.Forms.RadioButton()
        Me.optQueryTypeTable = New System.Windows.Forms.RadioButton()
        Me.cbxDatabaseFile = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbxTableName = New System.Windows.Forms.ComboBox()
        Me.txtSqlQuery = New System.Windows.Forms.TextBox()
        Me.txtActionName = New Aldenor.IO.LabeledTextBox()
        Me.txtActionType = New Aldenor.IO.LabeledTextBox()
        Me.grpFields = New System.Windows.Forms.GroupBox()
        Me.grpOtherFieldProperties = New System.Windows.Forms.GroupBox()
        Me.btnShowPropertyValueList = New System.Windows.Forms.Button()
        Me.optEnumAsText = New System.Windows.Forms.RadioButton()
        Me.optEnumAsInteger = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCopySourceFieldToValue = New System.Windows.Forms.Button()
        Me.lvSourceFields = New System.Windows.Forms.ListView()
        Me.colSourceFields = New System.Windows.Forms.ColumnHeader()
        Me.txtFieldsListViewEditField = New System.Windows.Forms.TextBox()
        Me.lvxFields = New Aldenor.Windows.Forms.Controls.ListViewEx()
        Me.colIncluded = New System.Windows.Forms.ColumnHeader()
        Me.colFieldName = New System.Windows.Forms.ColumnHeader()
        Me.colDescription = New System.Windows.Forms.ColumnHeader()
        Me.colDataType = New System.Windows.Forms.ColumnHeader()
        Me.colValue = New System.Windows.Forms.ColumnHeader()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpImportFrom.SuspendLayout()
        Me.grpFields.SuspendLayout()
        Me.grpOtherFieldProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpImportFrom
        '
        Me.grpImportFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpImportFrom.Controls.Add(Me.btnOpenDatabaseFile)
        Me.grpImportFrom.Controls.Add(Me.lblQueryResults)
        Me.grpImportFrom.Controls.Add(Me.btnTestQuery)
        Me.grpImportFrom.Controls.Add(Me.optQueryTypeSql)
        Me.grpImportFrom.Controls.Add(Me.optQueryTypeTable)
        Me.grpImportFrom.Controls.Add(Me.cbxDatabaseFile)
        Me.grpImportFrom.Controls.Add(Me.Label3)
        Me.grpImportFrom.Controls.Add(Me.cbxTableName)
        Me.grpImportFrom.Controls.Add(Me.txtSqlQuery)
        Me.grpImportFrom.Location = New System.Drawing.Point(8, 40)
        Me.grpImportFrom.Name = "grpImportFrom"
        Me.grpImportFrom.Size = New System.Drawing.Size(744, 176)
        Me.grpImportFrom.TabIndex = 3
        Me.grpImportFrom.TabStop = False
        Me.grpImportFrom.Text = "Import Data From Source"
        '
        'btnOpenDatabaseFile
        '
        Me.btnOpenDatabaseFile.Enabled = False
        Me.btnOpenDatabaseFile.Location = New System.Drawing.Point(392, 24)
        Me.btnOpenDatabaseFile.Name = "btnOpenDatabaseFile"
        Me.btnOpenDatabaseFile.Size = New System.Drawing.Size(75, 21)
        Me.btnOpenDatabaseFile.TabIndex = 12
        Me.btnOpenDatabaseFile.Text = "Open..."
        '
        'lblQueryResults
        '
        Me.lblQueryResults.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQueryResults.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblQueryResults.Location = New System.Drawing.Point(640, 48)
        Me.lblQueryResults.Name = "lblQueryResults"
        Me.lblQueryResults.Size = New System.Drawing.Size(96, 16)
        Me.lblQueryResults.TabIndex = 11
        Me.lblQueryResults.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnTestQuery
        '
        Me.btnTestQuery.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTestQuery.Enabled = False
        Me.btnTestQuery.Location = New System.Drawing.Point(640, 16)
        Me.btnTestQuery.Name = "btnTestQuery"
        Me.btnTestQuery.Size = New System.Drawing.Size(96, 24)
        Me.btnTestQuery.TabIndex = 10
        Me.btnTestQuery.Text = "Test Query..."
        '
        'optQueryTypeSql
        '
        Me.optQueryTypeSql.Location = New System.Drawing.Point(16, 88)
        Me.optQueryTypeSql.Name = "optQueryTypeSql"
        Me.optQueryTypeSql.Size = New System.Drawing.Size(112, 16)
        Me.optQueryTypeSql.TabIndex = 9
        Me.optQueryTypeSql.Text = "SQL Query"
        '
        'optQueryTypeTable
        '
        Me.optQueryTypeTable.Checked = True
        Me.optQueryTypeTable.Location = New System.Drawing.Point(16, 56)
        Me.optQueryTypeTable.Name = "optQueryTypeTable"
        Me.optQueryTypeTable.Size = New System.Drawing.Size(112, 16)
        Me.optQueryTypeTable.TabIndex = 8
        Me.optQueryTypeTable.TabStop = True
        Me.optQueryTypeTable.Text = "Entire Worksheet"
        '
        'cbxDatabaseFile
        '
        Me.cbxDatabaseFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDatabaseFile.Location = New System.Drawing.Point(136, 24)
        Me.cbxDatabaseFile.Name = "cbxDatabaseFile"
        Me.cbxDatabaseFile.Size = New System.Drawing.Size(248, 21)
        Me.cbxDatabaseFile.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Workbook or Database:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxTableName
        '
        Me.cbxTableName.Location = New System.Drawing.Point(136, 56)
        Me.cbxTableName.Name = "cbxTableName"
        Me.cbxTableName.Size = New System.Drawing.Size(248, 21)
        Me.cbxTableName.TabIndex = 5
        '
        'txtSqlQuery
        '
        Me.txtSqlQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlQuery.Location = New System.Drawing.Point(136, 88)
        Me.txtSqlQuery.Multiline = True
        Me.txtSqlQuery.Name = "txtSqlQuery"
        Me.txtSqlQuery.Size = New System.Drawing.Size(512, 80)
        Me.txtSqlQuery.TabIndex = 3
        '
        'txtActionName
        '
        Me.txtActionName.CaptionSpacing = 4
        Me.txtActionName.LabelText = "Action Name:"
        Me.txtActionName.Location = New System.Drawing.Point(8, 8)
        Me.txtActionName.MaxLength = 32767
        Me.txtActionName.Name = "txtActionName"
        Me.txtActionName.ReadOnly = False
        Me.txtActionName.Size = New System.Drawing.Size(192, 24)
        Me.txtActionName.TabIndex = 6
        Me.txtActionName.TextboxGridWidth = 8
        '
        'txtActionType
        '
        Me.txtActionType.CaptionSpacing = 4
        Me.txtActionType.Enabled = False
        Me.txtActionType.LabelText = "Action Type:"
        Me.txtActionType.Location = New System.Drawing.Point(216, 8)
        Me.txtActionType.MaxLength = 32767
        Me.txtActionType.Name = "txtActionType"
        Me.txtActionType.ReadOnly = False
        Me.txtActionType.Size = New System.Drawing.Size(248, 24)
        Me.txtActionType.TabIndex = 7
        Me.txtActionType.TextboxGridWidth = 8
        '
        'grpFields
        '
        Me.grpFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFields.Controls.Add(Me.grpOtherFieldProperties)
        Me.grpFields.Controls.Add(Me.btnCopySourceFieldToValue)
        Me.grpFields.Controls.Add(Me.lvSourceFields)
        Me.grpFields.Controls.Add(Me.txtFieldsListViewEditField)
        Me.grpFields.Controls.Add(Me.lvxFields)
        Me.grpFields.Location = New System.Drawing.Point(8, 224)
        Me.grpFields.Name = "grpFields"
        Me.grpFields.Size = New System.Drawing.Size(744, 253)
        Me.grpFields.TabIndex = 8
        Me.grpFields.TabStop = False
        Me.grpFields.Text = "Fields to Import"
        '
        'grpOtherFieldProperties
        '
        Me.grpOtherFieldProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOtherFieldProperties.Controls.Add(Me.btnShowPropertyValueList)
        Me.grpOtherFieldProperties.Controls.Add(Me.optEnumAsText)
        Me.grpOtherFieldProperties.Controls.Add(Me.optEnumAsInteger)
        Me.grpOtherFieldProperties.Controls.Add(Me.Label1)
        Me.grpOtherFieldProperties.Location = New System.Drawing.Point(9, 207)
        Me.grpOtherFieldProperties.Name = "grpOtherFieldProperties"
        Me.grpOtherFieldProperties.Size = New System.Drawing.Size(567, 40)
        Me.grpOtherFieldProperties.TabIndex = 19
        Me.grpOtherFieldProperties.TabStop = False
        Me.grpOtherFieldProperties.Text = "Other Field Properties"
        Me.grpOtherFieldProperties.Visible = False
        '
        'btnShowPropertyValueList
        '
        Me.btnShowPropertyValueList.Location = New System.Drawing.Point(278, 11)
        Me.btnShowPropertyValueList.Name = "btnShowPropertyValueList"
        Me.btnShowPropertyValueList.Size = New System.Drawing.Size(157, 23)
        Me.btnShowPropertyValueList.TabIndex = 3
        Me.btnShowPropertyValueList.Text = "Show List of Possible Values"
        Me.btnShowPropertyValueList.UseVisualStyleBackColor = True
        '
        'optEnumAsText
        '
        Me.optEnumAsText.AutoSize = True
        Me.optEnumAsText.Checked = True
        Me.optEnumAsText.Location = New System.Drawing.Point(217, 14)
        Me.optEnumAsText.Name = "optEnumAsText"
        Me.optEnumAsText.Size = New System.Drawing.Size(46, 17)
        Me.optEnumAsText.TabIndex = 2
        Me.optEnumAsText.TabStop = True
        Me.optEnumAsText.Text = "Text"
        Me.optEnumAsText.UseVisualStyleBackColor = True
        '
        'optEnumAsInteger
        '
        Me.optEnumAsInteger.AutoSize = True
        Me.optEnumAsInteger.Location = New System.Drawing.Point(153, 14)
        Me.optEnumAsInteger.Name = "optEnumAsInteger"
        Me.optEnumAsInteger.Size = New System.Drawing.Size(58, 17)
        Me.optEnumAsInteger.TabIndex = 1
        Me.optEnumAsInteger.Text = "Integer"
        Me.optEnumAsInteger.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(141, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Import Enumerated Type As:"
        '
        'btnCopySourceFieldToValue
        '
        Me.btnCopySourceFieldToValue.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnCopySourceFieldToValue.Enabled = False
        Me.btnCopySourceFieldToValue.Location = New System.Drawing.Point(581, 123)
        Me.btnCopySourceFieldToValue.Name = "btnCopySourceFieldToValue"
        Me.btnCopySourceFieldToValue.Size = New System.Drawing.Size(20, 24)
        Me.btnCopySourceFieldToValue.TabIndex = 18
        Me.btnCopySourceFieldToValue.Text = "<"
        '
        'lvSourceFields
        '
        Me.lvSourceFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvSourceFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSourceFields})
        Me.lvSourceFields.FullRowSelect = True
        Me.lvSourceFields.GridLines = True
        Me.lvSourceFields.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvSourceFields.HideSelection = False
        Me.lvSourceFields.Location = New System.Drawing.Point(608, 24)
        Me.lvSourceFields.Name = "lvSourceFields"
        Me.lvSourceFields.Size = New System.Drawing.Size(128, 221)
        Me.lvSourceFields.TabIndex = 17
        Me.lvSourceFields.UseCompatibleStateImageBehavior = False
        Me.lvSourceFields.View = System.Windows.Forms.View.Details
        '
        'colSourceFields
        '
        Me.colSourceFields.Text = "Fields From Source"
        Me.colSourceFields.Width = 120
        '
        'txtFieldsListViewEditField
        '
        Me.txtFieldsListViewEditField.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFieldsListViewEditField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFieldsListViewEditField.Location = New System.Drawing.Point(352, 8)
        Me.txtFieldsListViewEditField.Multiline = True
        Me.txtFieldsListViewEditField.Name = "txtFieldsListViewEditField"
        Me.txtFieldsListViewEditField.Size = New System.Drawing.Size(80, 16)
        Me.txtFieldsListViewEditField.TabIndex = 16
        Me.txtFieldsListViewEditField.Visible = False
        '
        'lvxFields
        '
        Me.lvxFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvxFields.CheckBoxes = True
        Me.lvxFields.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colIncluded, Me.colFieldName, Me.colDescription, Me.colDataType, Me.colValue})
        Me.lvxFields.DoubleClickActivation = False
        Me.lvxFields.FullRowSelect = True
        Me.lvxFields.GridLines = True
        Me.lvxFields.Location = New System.Drawing.Point(8, 24)
        Me.lvxFields.Name = "lvxFields"
        Me.lvxFields.Size = New System.Drawing.Size(568, 177)
        Me.lvxFields.TabIndex = 15
        Me.lvxFields.UseCompatibleStateImageBehavior = False
        Me.lvxFields.View = System.Windows.Forms.View.Details
        '
        'colIncluded
        '
        Me.colIncluded.Text = ""
        Me.colIncluded.Width = 18
        '
        'colFieldName
        '
        Me.colFieldName.Text = "Field Name"
        Me.colFieldName.Width = 117
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 159
        '
        'colDataType
        '
        Me.colDataType.Text = "Data Type"
        Me.colDataType.Width = 100
        '
        'colValue
        '
        Me.colValue.Text = "Source Field or Expression"
        Me.colValue.Width = 170
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(680, 485)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(600, 485)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        '
        'frmImportWizardAction
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(760, 517)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpFields)
        Me.Controls.Add(Me.txtActionType)
        Me.Controls.Add(Me.txtActionName)
        Me.Controls.Add(Me.grpImportFrom)
        Me.MinimumSize = New System.Drawing.Size(768, 472)
        Me.Name = "frmImportWizardAction"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Wizard Action"
        Me.grpImportFrom.ResumeLayout(False)
        Me.grpImportFrom.PerformLayout()
        Me.grpFields.ResumeLayout(False)
        Me.grpFields.PerformLayout()
        Me.grpOtherFieldProperties.ResumeLayout(False)
        Me.grpOtherFieldProperties.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
