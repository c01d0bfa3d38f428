Partial Class frmLogView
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSwid As System.Windows.Forms.TextBox
    Friend WithEvents txtLocalTable As System.Windows.Forms.TextBox
    Friend WithEvents dgLog As System.Windows.Forms.DataGrid
    Friend WithEvents ValueLogStyle As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents ValueLog_TStamp As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ValueLog_Value As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents AuditLogStyle As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents AuditLog_TStamp As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents AuditLog_UserName As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents AuditLog_Source As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents AuditLog_AuditAction As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ErrorLogStyle As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents ErrorLog_TStamp As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ErrorLog_Severity As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ErrorLog_Source As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ErrorLog_Message As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents ErrorLog_StackTrace As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents txtRecordCount As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ValueLog_Status As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents EventTableStyle As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents AlertTableStyle As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents AppTableStyle As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents AppTable_TStamp As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents AppTable_EventSwid As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents AppTable_MessageText As System.Windows.Forms.DataGridTextBoxColumn
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLogView))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtSwid = New System.Windows.Forms.TextBox
        Me.txtLocalTable = New System.Windows.Forms.TextBox
        Me.dgLog = New System.Windows.Forms.DataGrid
        Me.ValueLogStyle = New System.Windows.Forms.DataGridTableStyle
        Me.ValueLog_TStamp = New System.Windows.Forms.DataGridTextBoxColumn
        Me.ValueLog_Value = New System.Windows.Forms.DataGridTextBoxColumn
        Me.ValueLog_Status = New System.Windows.Forms.DataGridTextBoxColumn
        Me.AuditLogStyle = New System.Windows.Forms.DataGridTableStyle
        Me.AuditLog_TStamp = New System.Windows.Forms.DataGridTextBoxColumn
        Me.AuditLog_UserName = New System.Windows.Forms.DataGridTextBoxColumn
        Me.AuditLog_Source = New System.Windows.Forms.DataGridTextBoxColumn
        Me.AuditLog_AuditAction = New System.Windows.Forms.DataGridTextBoxColumn
        Me.ErrorLogStyle = New System.Windows.Forms.DataGridTableStyle
        Me.ErrorLog_TStamp = New System.Windows.Forms.DataGridTextBoxColumn
        Me.ErrorLog_Severity = New System.Windows.Forms.DataGridTextBoxColumn
        Me.ErrorLog_Source = New System.Windows.Forms.DataGridTextBoxColumn
        Me.ErrorLog_Message = New System.Windows.Forms.DataGridTextBoxColumn
        Me.ErrorLog_StackTrace = New System.Windows.Forms.DataGridTextBoxColumn
        Me.txtRecordCount = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.EventTableStyle = New System.Windows.Forms.DataGridTableStyle
        Me.AlertTableStyle = New System.Windows.Forms.DataGridTableStyle
        Me.AppTableStyle = New System.Windows.Forms.DataGridTableStyle
        Me.AppTable_TStamp = New System.Windows.Forms.DataGridTextBoxColumn
        Me.AppTable_EventSwid = New System.Windows.Forms.DataGridTextBoxColumn
        Me.AppTable_MessageText = New System.Windows.Forms.DataGridTextBoxColumn
        CType(Me.dgLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Swid:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Local Table:"
        '
        'txtSwid
        '
        Me.txtSwid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSwid.Location = New System.Drawing.Point(48, 6)
        Me.txtSwid.Name = "txtSwid"
        Me.txtSwid.ReadOnly = True
        Me.txtSwid.Size = New System.Drawing.Size(640, 20)
        Me.txtSwid.TabIndex = 2
        Me.txtSwid.Text = ""
        '
        'txtLocalTable
        '
        Me.txtLocalTable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocalTable.Location = New System.Drawing.Point(80, 32)
        Me.txtLocalTable.Name = "txtLocalTable"
        Me.txtLocalTable.ReadOnly = True
        Me.txtLocalTable.Size = New System.Drawing.Size(496, 20)
        Me.txtLocalTable.TabIndex = 3
        Me.txtLocalTable.Text = ""
        '
        'dgLog
        '
        Me.dgLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgLog.CaptionVisible = False
        Me.dgLog.DataMember = ""
        Me.dgLog.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgLog.Location = New System.Drawing.Point(8, 64)
        Me.dgLog.Name = "dgLog"
        Me.dgLog.ReadOnly = True
        Me.dgLog.RowHeadersVisible = False
        Me.dgLog.Size = New System.Drawing.Size(680, 248)
        Me.dgLog.TabIndex = 4
        '
        'ValueLogStyle
        '
        Me.ValueLogStyle.DataGrid = Me.dgLog
        Me.ValueLogStyle.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.ValueLog_TStamp, Me.ValueLog_Value, Me.ValueLog_Status})
        Me.ValueLogStyle.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.ValueLogStyle.MappingName = "ValueLogData"
        Me.ValueLogStyle.ReadOnly = True
        Me.ValueLogStyle.RowHeadersVisible = False
        '
        'ValueLog_TStamp
        '
        Me.ValueLog_TStamp.Format = "MM/dd/yyyy  hh:mm:ss tt"
        Me.ValueLog_TStamp.FormatInfo = Nothing
        Me.ValueLog_TStamp.HeaderText = "TStamp"
        Me.ValueLog_TStamp.MappingName = "TStamp"
        Me.ValueLog_TStamp.ReadOnly = True
        Me.ValueLog_TStamp.Width = 150
        '
        'ValueLog_Value
        '
        Me.ValueLog_Value.Format = ""
        Me.ValueLog_Value.FormatInfo = Nothing
        Me.ValueLog_Value.HeaderText = "Value"
        Me.ValueLog_Value.MappingName = "Value"
        Me.ValueLog_Value.ReadOnly = True
        Me.ValueLog_Value.Width = 125
        '
        'ValueLog_Status
        '
        Me.ValueLog_Status.Format = ""
        Me.ValueLog_Status.FormatInfo = Nothing
        Me.ValueLog_Status.HeaderText = "Status"
        Me.ValueLog_Status.MappingName = "Status"
        Me.ValueLog_Status.ReadOnly = True
        Me.ValueLog_Status.Width = 95
        '
        'AuditLogStyle
        '
        Me.AuditLogStyle.DataGrid = Me.dgLog
        Me.AuditLogStyle.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.AuditLog_TStamp, Me.AuditLog_UserName, Me.AuditLog_Source, Me.AuditLog_AuditAction})
        Me.AuditLogStyle.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.AuditLogStyle.MappingName = "AuditLogData"
        Me.AuditLogStyle.ReadOnly = True
        Me.AuditLogStyle.RowHeadersVisible = False
        '
        'AuditLog_TStamp
        '
        Me.AuditLog_TStamp.Format = "MM/dd/yyyy  hh:mm:ss tt"
        Me.AuditLog_TStamp.FormatInfo = Nothing
        Me.AuditLog_TStamp.HeaderText = "TStamp"
        Me.AuditLog_TStamp.MappingName = "TStamp"
        Me.AuditLog_TStamp.ReadOnly = True
        Me.AuditLog_TStamp.Width = 150
        '
        'AuditLog_UserName
        '
        Me.AuditLog_UserName.Format = ""
        Me.AuditLog_UserName.FormatInfo = Nothing
        Me.AuditLog_UserName.HeaderText = "UserName"
        Me.AuditLog_UserName.MappingName = "UserName"
        Me.AuditLog_UserName.ReadOnly = True
        Me.AuditLog_UserName.Width = 75
        '
        'AuditLog_Source
        '
        Me.AuditLog_Source.Format = ""
        Me.AuditLog_Source.FormatInfo = Nothing
        Me.AuditLog_Source.HeaderText = "Source"
        Me.AuditLog_Source.MappingName = "Source"
        Me.AuditLog_Source.ReadOnly = True
        Me.AuditLog_Source.Width = 150
        '
        'AuditLog_AuditAction
        '
        Me.AuditLog_AuditAction.Format = ""
        Me.AuditLog_AuditAction.FormatInfo = Nothing
        Me.AuditLog_AuditAction.HeaderText = "AuditAction"
        Me.AuditLog_AuditAction.MappingName = "AuditAction"
        Me.AuditLog_AuditAction.ReadOnly = True
        Me.AuditLog_AuditAction.Width = 300
        '
        'ErrorLogStyle
        '
        Me.ErrorLogStyle.DataGrid = Me.dgLog
        Me.ErrorLogStyle.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.ErrorLog_TStamp, Me.ErrorLog_Severity, Me.ErrorLog_Source, Me.ErrorLog_Message, Me.ErrorLog_StackTrace})
        Me.ErrorLogStyle.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.ErrorLogStyle.MappingName = "ErrorLogData"
        Me.ErrorLogStyle.ReadOnly = True
        Me.ErrorLogStyle.RowHeadersVisible = False
        '
        'ErrorLog_TStamp
        '
        Me.ErrorLog_TStamp.Format = "MM/dd/yyyy  hh:mm:ss tt"
        Me.ErrorLog_TStamp.FormatInfo = Nothing
        Me.ErrorLog_TStamp.HeaderText = "TStamp"
        Me.ErrorLog_TStamp.MappingName = "TStamp"
        Me.ErrorLog_TStamp.ReadOnly = True
        Me.ErrorLog_TStamp.Width = 150
        '
        'ErrorLog_Severity
        '
        Me.ErrorLog_Severity.Format = ""
        Me.ErrorLog_Severity.FormatInfo = Nothing
        Me.ErrorLog_Severity.HeaderText = "Severity"
        Me.ErrorLog_Severity.MappingName = "Severity"
        Me.ErrorLog_Severity.ReadOnly = True
        Me.ErrorLog_Severity.Width = 75
        '
        'ErrorLog_Source
        '
        Me.ErrorLog_Source.Format = ""
        Me.ErrorLog_Source.FormatInfo = Nothing
        Me.ErrorLog_Source.HeaderText = "Source"
        Me.ErrorLog_Source.MappingName = "Source"
        Me.ErrorLog_Source.ReadOnly = True
        Me.ErrorLog_Source.Width = 150
        '
        'ErrorLog_Message
        '
        Me.ErrorLog_Message.Format = ""
        Me.ErrorLog_Message.FormatInfo = Nothing
        Me.ErrorLog_Message.HeaderText = "Message"
        Me.ErrorLog_Message.MappingName = "Message"
        Me.ErrorLog_Message.ReadOnly = True
        Me.ErrorLog_Message.Width = 150
        '
        'ErrorLog_StackTrace
        '
        Me.ErrorLog_StackTrace.Format = ""
        Me.ErrorLog_StackTrace.FormatInfo = Nothing
        Me.ErrorLog_StackTrace.HeaderText = "StackTrace"
        Me.ErrorLog_StackTrace.MappingName = "StackTrace"
        Me.ErrorLog_StackTrace.ReadOnly = True
        Me.ErrorLog_StackTrace.Width = 200
        '
        'txtRecordCount
        '
        Me.txtRecordCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRecordCount.Location = New System.Drawing.Point(632, 32)
        Me.txtRecordCount.Name = "txtRecordCount"
        Me.txtRecordCount.ReadOnly = True
        Me.txtRecordCount.Size = New System.Drawing.Size(56, 20)
        Me.txtRecordCount.TabIndex = 6
        Me.txtRecordCount.Text = ""
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(584, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Records:"
        '
        'EventTableStyle
        '
        Me.EventTableStyle.DataGrid = Me.dgLog
        Me.EventTableStyle.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.EventTableStyle.MappingName = "EventTableData"
        Me.EventTableStyle.ReadOnly = True
        Me.EventTableStyle.RowHeadersVisible = False
        '
        'AlertTableStyle
        '
        Me.AlertTableStyle.DataGrid = Me.dgLog
        Me.AlertTableStyle.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.AlertTableStyle.MappingName = "AlertTableData"
        Me.AlertTableStyle.RowHeadersVisible = False
        '
        'AppTableStyle
        '
        Me.AppTableStyle.DataGrid = Me.dgLog
        Me.AppTableStyle.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.AppTable_TStamp, Me.AppTable_EventSwid, Me.AppTable_MessageText})
        Me.AppTableStyle.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.AppTableStyle.MappingName = "AppTableData"
        Me.AppTableStyle.ReadOnly = True
        Me.AppTableStyle.RowHeadersVisible = False
        '
        'AppTable_TStamp
        '
        Me.AppTable_TStamp.Format = "MM/dd/yyyy hh:mm:ss tt"
        Me.AppTable_TStamp.FormatInfo = Nothing
        Me.AppTable_TStamp.HeaderText = "TStamp"
        Me.AppTable_TStamp.MappingName = "TStamp"
        Me.AppTable_TStamp.ReadOnly = True
        Me.AppTable_TStamp.Width = 150
        '
        'AppTable_EventSwid
        '
        Me.AppTable_EventSwid.Format = ""
        Me.AppTable_EventSwid.FormatInfo = Nothing
        Me.AppTable_EventSwid.HeaderText = "Event Swid"
        Me.AppTable_EventSwid.MappingName = "EventSwid"
        Me.AppTable_EventSwid.ReadOnly = True
        Me.AppTable_EventSwid.Width = 150
        '
        'AppTable_MessageText
        '
        Me.AppTable_MessageText.Format = ""
        Me.AppTable_MessageText.FormatInfo = Nothing
        Me.AppTable_MessageText.HeaderText = "Message Text"
        Me.AppTable_MessageText.MappingName = "MessageText"
        Me.AppTable_MessageText.ReadOnly = True
        Me.AppTable_MessageText.Width = 300
        Me.dgLog.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.ValueLogStyle, Me.AuditLogStyle, Me.ErrorLogStyle, Me.EventTableStyle, Me.AlertTableStyle, Me.AppTableStyle})
        '
        'frmLogView
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(696, 318)
        Me.Controls.Add(Me.txtRecordCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.dgLog)
        Me.Controls.Add(Me.txtLocalTable)
        Me.Controls.Add(Me.txtSwid)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLogView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.dgLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
