Namespace UI.Node
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctEmails
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.spContainerEmails = New System.Windows.Forms.SplitContainer()
        Me.VeltaLiaBorderPanel1 = New Aldenor.Qt.VeltaLiaBorderPanel()
        Me.lvEmails = New Aldenor.Qt.UI.Application.VeltaLiaListView()
        Me.colSubject = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colFrom = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colLocation = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colReceived = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colSize = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.chkRecursive = New System.Windows.Forms.CheckBox()
        Me.pnlMessage = New Aldenor.Qt.VeltaLiaBorderPanel()
        Me.VeltaLiaBorderPanel2 = New Aldenor.Qt.VeltaLiaBorderPanel()
        Me.scEmail = New System.Windows.Forms.SplitContainer()
        Me.btnCopyAttachment = New System.Windows.Forms.Button()
        Me.lblAttachments = New System.Windows.Forms.Label()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.cbxAttachments = New System.Windows.Forms.ComboBox()
        Me.btnOpenAttachment = New System.Windows.Forms.Button()
        Me.webEmail = New System.Windows.Forms.WebBrowser()
        Me.spContainerEmails.Panel1.SuspendLayout()
        Me.spContainerEmails.Panel2.SuspendLayout()
        Me.spContainerEmails.SuspendLayout()
        Me.VeltaLiaBorderPanel1.SuspendLayout()
        Me.pnlMessage.SuspendLayout()
        Me.VeltaLiaBorderPanel2.SuspendLayout()
        Me.scEmail.Panel1.SuspendLayout()
        Me.scEmail.Panel2.SuspendLayout()
        Me.scEmail.SuspendLayout()
        Me.SuspendLayout()
        '
        'spContainerEmails
        '
        Me.spContainerEmails.BackColor = System.Drawing.Color.Transparent
        Me.spContainerEmails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spContainerEmails.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spContainerEmails.Location = New System.Drawing.Point(0, 0)
        Me.spContainerEmails.Name = "spContainerEmails"
        Me.spContainerEmails.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spContainerEmails.Panel1
        '
        Me.spContainerEmails.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.spContainerEmails.Panel1.Controls.Add(Me.VeltaLiaBorderPanel1)
        '
        'spContainerEmails.Panel2
        '
        Me.spContainerEmails.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.spContainerEmails.Panel2.Controls.Add(Me.pnlMessage)
        Me.spContainerEmails.Size = New System.Drawing.Size(395, 521)
        Me.spContainerEmails.SplitterDistance = 156
        Me.spContainerEmails.SplitterWidth = 5
        Me.spContainerEmails.TabIndex = 0
        '
        'VeltaLiaBorderPanel1
        '
        Me.VeltaLiaBorderPanel1.BackColor = System.Drawing.Color.Transparent
        Me.VeltaLiaBorderPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.lvEmails)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.chkRecursive)
        Me.VeltaLiaBorderPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VeltaLiaBorderPanel1.Location = New System.Drawing.Point(0, 0)
        Me.VeltaLiaBorderPanel1.Name = "VeltaLiaBorderPanel1"
        Me.VeltaLiaBorderPanel1.Size = New System.Drawing.Size(395, 156)
        Me.VeltaLiaBorderPanel1.TabIndex = 2
        '
        'lvEmails
        '
        Me.lvEmails.AllowDrop = True
        Me.lvEmails.AlwaysShowSelection = False
        Me.lvEmails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvEmails.ArrowDownName = ""
        Me.lvEmails.ArrowUpName = ""
        Me.lvEmails.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSubject, Me.colFrom, Me.colLocation, Me.colReceived, Me.colSize})
        Me.lvEmails.ColumnSortingDisabled = False
        Me.lvEmails.FullRowSelect = True
        Me.lvEmails.LastColumnClicked = -1
        Me.lvEmails.Location = New System.Drawing.Point(0, 24)
        Me.lvEmails.Name = "lvEmails"
        Me.lvEmails.Size = New System.Drawing.Size(395, 129)
        Me.lvEmails.TabIndex = 0
        Me.lvEmails.UseCompatibleStateImageBehavior = False
        Me.lvEmails.View = System.Windows.Forms.View.Details
        '
        'colSubject
        '
        Me.colSubject.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.Default
        Me.colSubject.Text = "Subject"
        Me.colSubject.Width = 132
        '
        'colFrom
        '
        Me.colFrom.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.Default
        Me.colFrom.Text = "From"
        Me.colFrom.Width = 127
        '
        'colLocation
        '
        Me.colLocation.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.Default
        Me.colLocation.Text = "Location"
        Me.colLocation.Width = 120
        '
        'colReceived
        '
        Me.colReceived.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.Date
        Me.colReceived.Text = "Received"
        Me.colReceived.Width = 108
        '
        'colSize
        '
        Me.colSize.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.Integer
        Me.colSize.Text = "Size"
        Me.colSize.Width = 61
        '
        'chkRecursive
        '
        Me.chkRecursive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRecursive.AutoSize = True
        Me.chkRecursive.Location = New System.Drawing.Point(202, 5)
        Me.chkRecursive.Name = "chkRecursive"
        Me.chkRecursive.Size = New System.Drawing.Size(190, 17)
        Me.chkRecursive.TabIndex = 1
        Me.chkRecursive.Text = "Also Show E-Mails from Child Items"
        Me.chkRecursive.UseVisualStyleBackColor = True
        '
        'pnlMessage
        '
        Me.pnlMessage.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.pnlMessage.Controls.Add(Me.VeltaLiaBorderPanel2)
        Me.pnlMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMessage.Location = New System.Drawing.Point(0, 0)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(395, 360)
        Me.pnlMessage.TabIndex = 1
        '
        'VeltaLiaBorderPanel2
        '
        Me.VeltaLiaBorderPanel2.BackColor = System.Drawing.Color.Transparent
        Me.VeltaLiaBorderPanel2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VeltaLiaBorderPanel2.Controls.Add(Me.scEmail)
        Me.VeltaLiaBorderPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VeltaLiaBorderPanel2.Location = New System.Drawing.Point(0, 0)
        Me.VeltaLiaBorderPanel2.Name = "VeltaLiaBorderPanel2"
        Me.VeltaLiaBorderPanel2.Size = New System.Drawing.Size(395, 360)
        Me.VeltaLiaBorderPanel2.TabIndex = 2
        '
        'scEmail
        '
        Me.scEmail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scEmail.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scEmail.Location = New System.Drawing.Point(1, 1)
        Me.scEmail.Name = "scEmail"
        Me.scEmail.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scEmail.Panel1
        '
        Me.scEmail.Panel1.Controls.Add(Me.btnCopyAttachment)
        Me.scEmail.Panel1.Controls.Add(Me.lblAttachments)
        Me.scEmail.Panel1.Controls.Add(Me.btnSaveAs)
        Me.scEmail.Panel1.Controls.Add(Me.cbxAttachments)
        Me.scEmail.Panel1.Controls.Add(Me.btnOpenAttachment)
        '
        'scEmail.Panel2
        '
        Me.scEmail.Panel2.Controls.Add(Me.webEmail)
        Me.scEmail.Size = New System.Drawing.Size(393, 358)
        Me.scEmail.SplitterDistance = 68
        Me.scEmail.TabIndex = 1
        '
        'btnCopyAttachment
        '
        Me.btnCopyAttachment.Location = New System.Drawing.Point(172, 35)
        Me.btnCopyAttachment.Name = "btnCopyAttachment"
        Me.btnCopyAttachment.Size = New System.Drawing.Size(75, 23)
        Me.btnCopyAttachment.TabIndex = 4
        Me.btnCopyAttachment.Text = "Copy"
        Me.btnCopyAttachment.UseVisualStyleBackColor = True
        '
        'lblAttachments
        '
        Me.lblAttachments.AutoSize = True
        Me.lblAttachments.Location = New System.Drawing.Point(13, 11)
        Me.lblAttachments.Name = "lblAttachments"
        Me.lblAttachments.Size = New System.Drawing.Size(72, 13)
        Me.lblAttachments.TabIndex = 0
        Me.lblAttachments.Text = "Attachments: "
        '
        'btnSaveAs
        '
        Me.btnSaveAs.AllowDrop = True
        Me.btnSaveAs.Location = New System.Drawing.Point(253, 35)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveAs.TabIndex = 3
        Me.btnSaveAs.Text = "Save As..."
        Me.btnSaveAs.UseVisualStyleBackColor = True
        '
        'cbxAttachments
        '
        Me.cbxAttachments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxAttachments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAttachments.FormattingEnabled = True
        Me.cbxAttachments.Location = New System.Drawing.Point(91, 8)
        Me.cbxAttachments.Name = "cbxAttachments"
        Me.cbxAttachments.Size = New System.Drawing.Size(237, 21)
        Me.cbxAttachments.TabIndex = 1
        '
        'btnOpenAttachment
        '
        Me.btnOpenAttachment.Location = New System.Drawing.Point(91, 35)
        Me.btnOpenAttachment.Name = "btnOpenAttachment"
        Me.btnOpenAttachment.Size = New System.Drawing.Size(75, 23)
        Me.btnOpenAttachment.TabIndex = 2
        Me.btnOpenAttachment.Text = "Open"
        Me.btnOpenAttachment.UseVisualStyleBackColor = True
        '
        'webEmail
        '
        Me.webEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webEmail.IsWebBrowserContextMenuEnabled = False
        Me.webEmail.Location = New System.Drawing.Point(0, 0)
        Me.webEmail.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webEmail.Name = "webEmail"
        Me.webEmail.Size = New System.Drawing.Size(393, 286)
        Me.webEmail.TabIndex = 0
        '
        'VeltaLiaTabPageUctEmails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.spContainerEmails)
        Me.Name = "VeltaLiaTabPageUctEmails"
        Me.Size = New System.Drawing.Size(395, 521)
        Me.spContainerEmails.Panel1.ResumeLayout(False)
        Me.spContainerEmails.Panel2.ResumeLayout(False)
        Me.spContainerEmails.ResumeLayout(False)
        Me.VeltaLiaBorderPanel1.ResumeLayout(False)
        Me.VeltaLiaBorderPanel1.PerformLayout()
        Me.pnlMessage.ResumeLayout(False)
        Me.VeltaLiaBorderPanel2.ResumeLayout(False)
        Me.scEmail.Panel1.ResumeLayout(False)
        Me.scEmail.Panel1.PerformLayout()
        Me.scEmail.Panel2.ResumeLayout(False)
        Me.scEmail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents spContainerEmails As System.Windows.Forms.SplitContainer
    Friend WithEvents chkRecursive As System.Windows.Forms.CheckBox
    Friend WithEvents lvEmails As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents colFrom As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colSubject As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colReceived As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colSize As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents webEmail As System.Windows.Forms.WebBrowser
    Friend WithEvents colLocation As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents pnlMessage As Aldenor.Qt.VeltaLiaBorderPanel
    Friend WithEvents VeltaLiaBorderPanel1 As Aldenor.Qt.VeltaLiaBorderPanel
    Friend WithEvents scEmail As System.Windows.Forms.SplitContainer
    Friend WithEvents cbxAttachments As System.Windows.Forms.ComboBox
    Friend WithEvents lblAttachments As System.Windows.Forms.Label
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents btnOpenAttachment As System.Windows.Forms.Button
    Friend WithEvents VeltaLiaBorderPanel2 As Aldenor.Qt.VeltaLiaBorderPanel
    Friend WithEvents btnCopyAttachment As System.Windows.Forms.Button

End Class
End Namespace
