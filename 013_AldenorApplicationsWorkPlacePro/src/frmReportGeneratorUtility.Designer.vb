Partial Class frmReportGeneratorUtility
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

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpenWpx As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveWpx As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRun As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRunGenerateReport As System.Windows.Forms.MenuItem
    Friend WithEvents btnLocalDatabaseSelect As System.Windows.Forms.Button
    Friend WithEvents txtLocalDatabase As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSqlQuery As System.Windows.Forms.TextBox
    Friend WithEvents txtTemplateFilename As System.Windows.Forms.TextBox
    Friend WithEvents btnTemplateFileBrowse As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOutputFilename As System.Windows.Forms.TextBox
    Friend WithEvents btnOutputFileBrowse As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtEmailSubject As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtEmailFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtEmailTo As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtEmailAttachmentFilename As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnDefineReportSets As System.Windows.Forms.Button
    Friend WithEvents optSqlQuery As System.Windows.Forms.RadioButton
    Friend WithEvents optLogReportSet As System.Windows.Forms.RadioButton
    Friend WithEvents txtLogReportSet As System.Windows.Forms.TextBox
    Friend WithEvents grpQueryType As System.Windows.Forms.GroupBox
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents grpSqlQuery As System.Windows.Forms.GroupBox
    Friend WithEvents grpReportSet As System.Windows.Forms.GroupBox
    Friend WithEvents optReportSetDatesNDays As System.Windows.Forms.RadioButton
    Friend WithEvents txtReportSetDatesNDays As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxJoinType As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents optReportSetDatesAbsolute As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents chkAutoPrintReport As System.Windows.Forms.CheckBox
    Friend WithEvents txtReportSetJoinNSeconds As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportGeneratorUtility))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileNew = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenWpx = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveWpx = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuRun = New System.Windows.Forms.MenuItem
        Me.mnuRunGenerateReport = New System.Windows.Forms.MenuItem
        Me.btnLocalDatabaseSelect = New System.Windows.Forms.Button
        Me.txtLocalDatabase = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtSqlQuery = New System.Windows.Forms.TextBox
        Me.txtTemplateFilename = New System.Windows.Forms.TextBox
        Me.btnTemplateFileBrowse = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtOutputFilename = New System.Windows.Forms.TextBox
        Me.btnOutputFileBrowse = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtEmailAttachmentFilename = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtEmailSubject = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtEmailFrom = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtEmailTo = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnDefineReportSets = New System.Windows.Forms.Button
        Me.optSqlQuery = New System.Windows.Forms.RadioButton
        Me.optLogReportSet = New System.Windows.Forms.RadioButton
        Me.txtLogReportSet = New System.Windows.Forms.TextBox
        Me.grpQueryType = New System.Windows.Forms.GroupBox
        Me.grpReportSet = New System.Windows.Forms.GroupBox
        Me.txtReportSetJoinNSeconds = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.cbxJoinType = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.optReportSetDatesNDays = New System.Windows.Forms.RadioButton
        Me.optReportSetDatesAbsolute = New System.Windows.Forms.RadioButton
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.Label6 = New System.Windows.Forms.Label
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.txtReportSetDatesNDays = New System.Windows.Forms.TextBox
        Me.grpSqlQuery = New System.Windows.Forms.GroupBox
        Me.chkAutoPrintReport = New System.Windows.Forms.CheckBox
        Me.GroupBox2.SuspendLayout()
        Me.grpQueryType.SuspendLayout()
        Me.grpReportSet.SuspendLayout()
        Me.grpSqlQuery.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuRun})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNew, Me.MenuItem3, Me.mnuFileOpenWpx, Me.mnuFileSaveWpx, Me.MenuItem6, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Index = 0
        Me.mnuFileNew.Text = "&New"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        '
        'mnuFileOpenWpx
        '
        Me.mnuFileOpenWpx.Index = 2
        Me.mnuFileOpenWpx.Text = "&Open WPR File..."
        '
        'mnuFileSaveWpx
        '
        Me.mnuFileSaveWpx.Index = 3
        Me.mnuFileSaveWpx.Text = "&Save WPR File..."
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 4
        Me.MenuItem6.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 5
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuRun
        '
        Me.mnuRun.Index = 1
        Me.mnuRun.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRunGenerateReport})
        Me.mnuRun.Text = "&Run"
        '
        'mnuRunGenerateReport
        '
        Me.mnuRunGenerateReport.Index = 0
        Me.mnuRunGenerateReport.Text = "&Generate Report"
        '
        'btnLocalDatabaseSelect
        '
        Me.btnLocalDatabaseSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLocalDatabaseSelect.Location = New System.Drawing.Point(542, 16)
        Me.btnLocalDatabaseSelect.Name = "btnLocalDatabaseSelect"
        Me.btnLocalDatabaseSelect.Size = New System.Drawing.Size(72, 20)
        Me.btnLocalDatabaseSelect.TabIndex = 1
        Me.btnLocalDatabaseSelect.Text = "Select..."
        '
        'txtLocalDatabase
        '
        Me.txtLocalDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocalDatabase.Location = New System.Drawing.Point(104, 16)
        Me.txtLocalDatabase.Name = "txtLocalDatabase"
        Me.txtLocalDatabase.ReadOnly = True
        Me.txtLocalDatabase.Size = New System.Drawing.Size(430, 20)
        Me.txtLocalDatabase.TabIndex = 0
        Me.txtLocalDatabase.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Local Database:"
        '
        'txtSqlQuery
        '
        Me.txtSqlQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlQuery.Location = New System.Drawing.Point(16, 24)
        Me.txtSqlQuery.Multiline = True
        Me.txtSqlQuery.Name = "txtSqlQuery"
        Me.txtSqlQuery.Size = New System.Drawing.Size(558, 59)
        Me.txtSqlQuery.TabIndex = 0
        Me.txtSqlQuery.Text = "SELECT * FROM "
        '
        'txtTemplateFilename
        '
        Me.txtTemplateFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTemplateFilename.Location = New System.Drawing.Point(103, 281)
        Me.txtTemplateFilename.Name = "txtTemplateFilename"
        Me.txtTemplateFilename.Size = New System.Drawing.Size(430, 20)
        Me.txtTemplateFilename.TabIndex = 3
        '
        'btnTemplateFileBrowse
        '
        Me.btnTemplateFileBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTemplateFileBrowse.Location = New System.Drawing.Point(541, 281)
        Me.btnTemplateFileBrowse.Name = "btnTemplateFileBrowse"
        Me.btnTemplateFileBrowse.Size = New System.Drawing.Size(72, 20)
        Me.btnTemplateFileBrowse.TabIndex = 4
        Me.btnTemplateFileBrowse.Text = "Browse..."
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 281)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Report Template:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 313)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Output File Name:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtOutputFilename
        '
        Me.txtOutputFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutputFilename.Location = New System.Drawing.Point(103, 313)
        Me.txtOutputFilename.Name = "txtOutputFilename"
        Me.txtOutputFilename.Size = New System.Drawing.Size(430, 20)
        Me.txtOutputFilename.TabIndex = 5
        '
        'btnOutputFileBrowse
        '
        Me.btnOutputFileBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOutputFileBrowse.Location = New System.Drawing.Point(541, 313)
        Me.btnOutputFileBrowse.Name = "btnOutputFileBrowse"
        Me.btnOutputFileBrowse.Size = New System.Drawing.Size(72, 20)
        Me.btnOutputFileBrowse.TabIndex = 6
        Me.btnOutputFileBrowse.Text = "Browse..."
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtEmailAttachmentFilename)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtEmailSubject)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtEmailFrom)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txtEmailTo)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 376)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(606, 80)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "E-Mail Report"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(520, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = ".xls"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEmailAttachmentFilename
        '
        Me.txtEmailAttachmentFilename.Location = New System.Drawing.Point(368, 24)
        Me.txtEmailAttachmentFilename.Name = "txtEmailAttachmentFilename"
        Me.txtEmailAttachmentFilename.Size = New System.Drawing.Size(152, 20)
        Me.txtEmailAttachmentFilename.TabIndex = 2
        Me.txtEmailAttachmentFilename.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(248, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Attachment File Name:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmailSubject
        '
        Me.txtEmailSubject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmailSubject.Location = New System.Drawing.Point(368, 48)
        Me.txtEmailSubject.Name = "txtEmailSubject"
        Me.txtEmailSubject.Size = New System.Drawing.Size(230, 20)
        Me.txtEmailSubject.TabIndex = 3
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(248, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 16)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Subject:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmailFrom
        '
        Me.txtEmailFrom.Location = New System.Drawing.Point(88, 48)
        Me.txtEmailFrom.Name = "txtEmailFrom"
        Me.txtEmailFrom.Size = New System.Drawing.Size(160, 20)
        Me.txtEmailFrom.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 16)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Email From:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmailTo
        '
        Me.txtEmailTo.Location = New System.Drawing.Point(88, 24)
        Me.txtEmailTo.Name = "txtEmailTo"
        Me.txtEmailTo.Size = New System.Drawing.Size(160, 20)
        Me.txtEmailTo.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(32, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 16)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Email To:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnDefineReportSets
        '
        Me.btnDefineReportSets.Location = New System.Drawing.Point(16, 24)
        Me.btnDefineReportSets.Name = "btnDefineReportSets"
        Me.btnDefineReportSets.Size = New System.Drawing.Size(120, 20)
        Me.btnDefineReportSets.TabIndex = 0
        Me.btnDefineReportSets.Text = "Define Report Set..."
        '
        'optSqlQuery
        '
        Me.optSqlQuery.Checked = True
        Me.optSqlQuery.Location = New System.Drawing.Point(16, 24)
        Me.optSqlQuery.Name = "optSqlQuery"
        Me.optSqlQuery.Size = New System.Drawing.Size(80, 16)
        Me.optSqlQuery.TabIndex = 0
        Me.optSqlQuery.TabStop = True
        Me.optSqlQuery.Text = "SQL Query:"
        '
        'optLogReportSet
        '
        Me.optLogReportSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optLogReportSet.Location = New System.Drawing.Point(16, 123)
        Me.optLogReportSet.Name = "optLogReportSet"
        Me.optLogReportSet.Size = New System.Drawing.Size(104, 18)
        Me.optLogReportSet.TabIndex = 1
        Me.optLogReportSet.Text = "Log Report Set"
        '
        'txtLogReportSet
        '
        Me.txtLogReportSet.Location = New System.Drawing.Point(144, 24)
        Me.txtLogReportSet.Name = "txtLogReportSet"
        Me.txtLogReportSet.ReadOnly = True
        Me.txtLogReportSet.Size = New System.Drawing.Size(144, 20)
        Me.txtLogReportSet.TabIndex = 1
        '
        'grpQueryType
        '
        Me.grpQueryType.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpQueryType.Controls.Add(Me.optLogReportSet)
        Me.grpQueryType.Controls.Add(Me.grpReportSet)
        Me.grpQueryType.Controls.Add(Me.optSqlQuery)
        Me.grpQueryType.Controls.Add(Me.grpSqlQuery)
        Me.grpQueryType.Location = New System.Drawing.Point(16, 48)
        Me.grpQueryType.Name = "grpQueryType"
        Me.grpQueryType.Size = New System.Drawing.Size(598, 219)
        Me.grpQueryType.TabIndex = 2
        Me.grpQueryType.TabStop = False
        Me.grpQueryType.Text = "Report Query Type"
        '
        'grpReportSet
        '
        Me.grpReportSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpReportSet.Controls.Add(Me.txtReportSetJoinNSeconds)
        Me.grpReportSet.Controls.Add(Me.Label12)
        Me.grpReportSet.Controls.Add(Me.Label7)
        Me.grpReportSet.Controls.Add(Me.cbxJoinType)
        Me.grpReportSet.Controls.Add(Me.Label1)
        Me.grpReportSet.Controls.Add(Me.optReportSetDatesNDays)
        Me.grpReportSet.Controls.Add(Me.optReportSetDatesAbsolute)
        Me.grpReportSet.Controls.Add(Me.txtLogReportSet)
        Me.grpReportSet.Controls.Add(Me.btnDefineReportSets)
        Me.grpReportSet.Controls.Add(Me.dtpFrom)
        Me.grpReportSet.Controls.Add(Me.Label6)
        Me.grpReportSet.Controls.Add(Me.dtpTo)
        Me.grpReportSet.Controls.Add(Me.txtReportSetDatesNDays)
        Me.grpReportSet.Location = New System.Drawing.Point(8, 123)
        Me.grpReportSet.Name = "grpReportSet"
        Me.grpReportSet.Size = New System.Drawing.Size(584, 88)
        Me.grpReportSet.TabIndex = 21
        Me.grpReportSet.TabStop = False
        '
        'txtReportSetJoinNSeconds
        '
        Me.txtReportSetJoinNSeconds.Location = New System.Drawing.Point(544, 24)
        Me.txtReportSetJoinNSeconds.Name = "txtReportSetJoinNSeconds"
        Me.txtReportSetJoinNSeconds.Size = New System.Drawing.Size(32, 20)
        Me.txtReportSetJoinNSeconds.TabIndex = 27
        Me.txtReportSetJoinNSeconds.Text = "1"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(448, 26)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(94, 13)
        Me.Label12.TabIndex = 26
        Me.Label12.Text = "Within N seconds:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(304, 26)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Join Type:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbxJoinType
        '
        Me.cbxJoinType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxJoinType.Items.AddRange(New Object() {"LEFT", "INNER"})
        Me.cbxJoinType.Location = New System.Drawing.Point(360, 24)
        Me.cbxJoinType.Name = "cbxJoinType"
        Me.cbxJoinType.Size = New System.Drawing.Size(80, 21)
        Me.cbxJoinType.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(516, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Days"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optReportSetDatesNDays
        '
        Me.optReportSetDatesNDays.Location = New System.Drawing.Point(416, 56)
        Me.optReportSetDatesNDays.Name = "optReportSetDatesNDays"
        Me.optReportSetDatesNDays.Size = New System.Drawing.Size(48, 24)
        Me.optReportSetDatesNDays.TabIndex = 6
        Me.optReportSetDatesNDays.Text = "Last"
        '
        'optReportSetDatesAbsolute
        '
        Me.optReportSetDatesAbsolute.Checked = True
        Me.optReportSetDatesAbsolute.Location = New System.Drawing.Point(16, 56)
        Me.optReportSetDatesAbsolute.Name = "optReportSetDatesAbsolute"
        Me.optReportSetDatesAbsolute.Size = New System.Drawing.Size(56, 24)
        Me.optReportSetDatesAbsolute.TabIndex = 3
        Me.optReportSetDatesAbsolute.TabStop = True
        Me.optReportSetDatesAbsolute.Text = "From:"
        '
        'dtpFrom
        '
        Me.dtpFrom.CustomFormat = "MM/dd/yyyy h:mm tt "
        Me.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFrom.Location = New System.Drawing.Point(72, 58)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(136, 20)
        Me.dtpFrom.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(216, 60)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "To:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpTo
        '
        Me.dtpTo.CustomFormat = "MM/dd/yyyy h:mm tt "
        Me.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTo.Location = New System.Drawing.Point(240, 58)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(136, 20)
        Me.dtpTo.TabIndex = 5
        '
        'txtReportSetDatesNDays
        '
        Me.txtReportSetDatesNDays.Location = New System.Drawing.Point(464, 58)
        Me.txtReportSetDatesNDays.Name = "txtReportSetDatesNDays"
        Me.txtReportSetDatesNDays.Size = New System.Drawing.Size(48, 20)
        Me.txtReportSetDatesNDays.TabIndex = 7
        Me.txtReportSetDatesNDays.Text = "1"
        '
        'grpSqlQuery
        '
        Me.grpSqlQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSqlQuery.Controls.Add(Me.txtSqlQuery)
        Me.grpSqlQuery.Location = New System.Drawing.Point(8, 24)
        Me.grpSqlQuery.Name = "grpSqlQuery"
        Me.grpSqlQuery.Size = New System.Drawing.Size(582, 91)
        Me.grpSqlQuery.TabIndex = 20
        Me.grpSqlQuery.TabStop = False
        '
        'chkAutoPrintReport
        '
        Me.chkAutoPrintReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAutoPrintReport.AutoSize = True
        Me.chkAutoPrintReport.Location = New System.Drawing.Point(103, 339)
        Me.chkAutoPrintReport.Name = "chkAutoPrintReport"
        Me.chkAutoPrintReport.Size = New System.Drawing.Size(147, 17)
        Me.chkAutoPrintReport.TabIndex = 9
        Me.chkAutoPrintReport.Text = "Automatically Print Report"
        Me.chkAutoPrintReport.UseVisualStyleBackColor = True
        '
        'frmReportGeneratorUtility
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(622, 470)
        Me.Controls.Add(Me.chkAutoPrintReport)
        Me.Controls.Add(Me.grpQueryType)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtOutputFilename)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtTemplateFilename)
        Me.Controls.Add(Me.txtLocalDatabase)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btnOutputFileBrowse)
        Me.Controls.Add(Me.btnTemplateFileBrowse)
        Me.Controls.Add(Me.btnLocalDatabaseSelect)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(608, 504)
        Me.Name = "frmReportGeneratorUtility"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WorkPlace Pro Utilities - Report Generator Utility"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpQueryType.ResumeLayout(False)
        Me.grpReportSet.ResumeLayout(False)
        Me.grpReportSet.PerformLayout()
        Me.grpSqlQuery.ResumeLayout(False)
        Me.grpSqlQuery.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
