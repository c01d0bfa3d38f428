Namespace UI.Node.Projects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctProjectProperties
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblCheckoutTitle = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.VeltaLiaTableLayoutPanel1 = New Aldenor.Qt.UI.Application.VeltaLiaTableLayoutPanel()
        Me.txtCheckoutStatus = New System.Windows.Forms.TextBox()
        Me.txtCheckedOutTo = New System.Windows.Forms.TextBox()
        Me.txtCheckoutDate = New System.Windows.Forms.TextBox()
        Me.btnCheckout = New System.Windows.Forms.Button()
        Me.btnCheckin = New System.Windows.Forms.Button()
        Me.btnOverrideCheckout = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.VeltaLiaTableLayoutPanel2 = New Aldenor.Qt.UI.Application.VeltaLiaTableLayoutPanel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtLastUploaded = New System.Windows.Forms.TextBox()
        Me.txtLastDownloaded = New System.Windows.Forms.TextBox()
        Me.btnUploadChanges = New System.Windows.Forms.Button()
        Me.btnGetLatest = New System.Windows.Forms.Button()
        Me.VeltaLiaTableLayoutPanel1.SuspendLayout()
        Me.VeltaLiaTableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCheckoutTitle
        '
        Me.lblCheckoutTitle.AutoSize = True
        Me.lblCheckoutTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCheckoutTitle.Location = New System.Drawing.Point(15, 16)
        Me.lblCheckoutTitle.Name = "lblCheckoutTitle"
        Me.lblCheckoutTitle.Size = New System.Drawing.Size(178, 16)
        Me.lblCheckoutTitle.TabIndex = 0
        Me.lblCheckoutTitle.Text = "Project Checkout Details"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(5, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 26)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Check Out Status:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(5, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 26)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Checked Out To:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Location = New System.Drawing.Point(5, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 26)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Check Out Date:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VeltaLiaTableLayoutPanel1
        '
        Me.VeltaLiaTableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VeltaLiaTableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.VeltaLiaTableLayoutPanel1.ColumnCount = 2
        Me.VeltaLiaTableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.VeltaLiaTableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.VeltaLiaTableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.VeltaLiaTableLayoutPanel1.Controls.Add(Me.Label3, 0, 2)
        Me.VeltaLiaTableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.VeltaLiaTableLayoutPanel1.Controls.Add(Me.txtCheckoutStatus, 1, 0)
        Me.VeltaLiaTableLayoutPanel1.Controls.Add(Me.txtCheckedOutTo, 1, 1)
        Me.VeltaLiaTableLayoutPanel1.Controls.Add(Me.txtCheckoutDate, 1, 2)
        Me.VeltaLiaTableLayoutPanel1.Location = New System.Drawing.Point(18, 45)
        Me.VeltaLiaTableLayoutPanel1.Name = "VeltaLiaTableLayoutPanel1"
        Me.VeltaLiaTableLayoutPanel1.RowCount = 3
        Me.VeltaLiaTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.VeltaLiaTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.VeltaLiaTableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.VeltaLiaTableLayoutPanel1.Size = New System.Drawing.Size(338, 86)
        Me.VeltaLiaTableLayoutPanel1.TabIndex = 4
        '
        'txtCheckoutStatus
        '
        Me.txtCheckoutStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCheckoutStatus.Enabled = False
        Me.txtCheckoutStatus.Location = New System.Drawing.Point(117, 5)
        Me.txtCheckoutStatus.Name = "txtCheckoutStatus"
        Me.txtCheckoutStatus.Size = New System.Drawing.Size(226, 20)
        Me.txtCheckoutStatus.TabIndex = 4
        '
        'txtCheckedOutTo
        '
        Me.txtCheckedOutTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCheckedOutTo.Enabled = False
        Me.txtCheckedOutTo.Location = New System.Drawing.Point(117, 33)
        Me.txtCheckedOutTo.Name = "txtCheckedOutTo"
        Me.txtCheckedOutTo.Size = New System.Drawing.Size(226, 20)
        Me.txtCheckedOutTo.TabIndex = 5
        '
        'txtCheckoutDate
        '
        Me.txtCheckoutDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCheckoutDate.Enabled = False
        Me.txtCheckoutDate.Location = New System.Drawing.Point(117, 61)
        Me.txtCheckoutDate.Name = "txtCheckoutDate"
        Me.txtCheckoutDate.Size = New System.Drawing.Size(226, 20)
        Me.txtCheckoutDate.TabIndex = 6
        '
        'btnCheckout
        '
        Me.btnCheckout.Location = New System.Drawing.Point(18, 137)
        Me.btnCheckout.Name = "btnCheckout"
        Me.btnCheckout.Size = New System.Drawing.Size(109, 23)
        Me.btnCheckout.TabIndex = 5
        Me.btnCheckout.Text = "Check Out Project"
        Me.btnCheckout.UseVisualStyleBackColor = True
        '
        'btnCheckin
        '
        Me.btnCheckin.Location = New System.Drawing.Point(133, 137)
        Me.btnCheckin.Name = "btnCheckin"
        Me.btnCheckin.Size = New System.Drawing.Size(109, 23)
        Me.btnCheckin.TabIndex = 6
        Me.btnCheckin.Text = "Check In Project"
        Me.btnCheckin.UseVisualStyleBackColor = True
        '
        'btnOverrideCheckout
        '
        Me.btnOverrideCheckout.Location = New System.Drawing.Point(248, 137)
        Me.btnOverrideCheckout.Name = "btnOverrideCheckout"
        Me.btnOverrideCheckout.Size = New System.Drawing.Size(109, 23)
        Me.btnOverrideCheckout.TabIndex = 7
        Me.btnOverrideCheckout.Text = "Override Checkout"
        Me.btnOverrideCheckout.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(15, 211)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(223, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Project Synchronization Details"
        '
        'VeltaLiaTableLayoutPanel2
        '
        Me.VeltaLiaTableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VeltaLiaTableLayoutPanel2.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Inset
        Me.VeltaLiaTableLayoutPanel2.ColumnCount = 2
        Me.VeltaLiaTableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.VeltaLiaTableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.VeltaLiaTableLayoutPanel2.Controls.Add(Me.Label5, 0, 0)
        Me.VeltaLiaTableLayoutPanel2.Controls.Add(Me.Label6, 0, 1)
        Me.VeltaLiaTableLayoutPanel2.Controls.Add(Me.txtLastUploaded, 1, 0)
        Me.VeltaLiaTableLayoutPanel2.Controls.Add(Me.txtLastDownloaded, 1, 1)
        Me.VeltaLiaTableLayoutPanel2.Location = New System.Drawing.Point(18, 239)
        Me.VeltaLiaTableLayoutPanel2.Name = "VeltaLiaTableLayoutPanel2"
        Me.VeltaLiaTableLayoutPanel2.RowCount = 2
        Me.VeltaLiaTableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.VeltaLiaTableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.VeltaLiaTableLayoutPanel2.Size = New System.Drawing.Size(338, 62)
        Me.VeltaLiaTableLayoutPanel2.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Location = New System.Drawing.Point(5, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 28)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Last Uploaded:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.Location = New System.Drawing.Point(5, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 28)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Last Downloaded:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLastUploaded
        '
        Me.txtLastUploaded.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLastUploaded.Enabled = False
        Me.txtLastUploaded.Location = New System.Drawing.Point(117, 5)
        Me.txtLastUploaded.Name = "txtLastUploaded"
        Me.txtLastUploaded.Size = New System.Drawing.Size(216, 20)
        Me.txtLastUploaded.TabIndex = 2
        '
        'txtLastDownloaded
        '
        Me.txtLastDownloaded.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLastDownloaded.Enabled = False
        Me.txtLastDownloaded.Location = New System.Drawing.Point(117, 35)
        Me.txtLastDownloaded.Name = "txtLastDownloaded"
        Me.txtLastDownloaded.Size = New System.Drawing.Size(216, 20)
        Me.txtLastDownloaded.TabIndex = 3
        '
        'btnUploadChanges
        '
        Me.btnUploadChanges.Location = New System.Drawing.Point(167, 307)
        Me.btnUploadChanges.Name = "btnUploadChanges"
        Me.btnUploadChanges.Size = New System.Drawing.Size(143, 23)
        Me.btnUploadChanges.TabIndex = 10
        Me.btnUploadChanges.Text = "Upload To Server"
        Me.btnUploadChanges.UseVisualStyleBackColor = True
        '
        'btnGetLatest
        '
        Me.btnGetLatest.Location = New System.Drawing.Point(18, 307)
        Me.btnGetLatest.Name = "btnGetLatest"
        Me.btnGetLatest.Size = New System.Drawing.Size(143, 23)
        Me.btnGetLatest.TabIndex = 11
        Me.btnGetLatest.Text = "Download From Server"
        Me.btnGetLatest.UseVisualStyleBackColor = True
        '
        'VeltaLiaTabPageUctProjectProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnGetLatest)
        Me.Controls.Add(Me.btnUploadChanges)
        Me.Controls.Add(Me.VeltaLiaTableLayoutPanel2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnOverrideCheckout)
        Me.Controls.Add(Me.btnCheckin)
        Me.Controls.Add(Me.btnCheckout)
        Me.Controls.Add(Me.VeltaLiaTableLayoutPanel1)
        Me.Controls.Add(Me.lblCheckoutTitle)
        Me.Name = "VeltaLiaTabPageUctProjectProperties"
        Me.Size = New System.Drawing.Size(372, 381)
        Me.VeltaLiaTableLayoutPanel1.ResumeLayout(False)
        Me.VeltaLiaTableLayoutPanel1.PerformLayout()
        Me.VeltaLiaTableLayoutPanel2.ResumeLayout(False)
        Me.VeltaLiaTableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCheckoutTitle As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents VeltaLiaTableLayoutPanel1 As Aldenor.Qt.UI.Application.VeltaLiaTableLayoutPanel
    Friend WithEvents txtCheckoutStatus As System.Windows.Forms.TextBox
    Friend WithEvents txtCheckedOutTo As System.Windows.Forms.TextBox
    Friend WithEvents txtCheckoutDate As System.Windows.Forms.TextBox
    Friend WithEvents btnCheckout As System.Windows.Forms.Button
    Friend WithEvents btnCheckin As System.Windows.Forms.Button
    Friend WithEvents btnOverrideCheckout As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents VeltaLiaTableLayoutPanel2 As Aldenor.Qt.UI.Application.VeltaLiaTableLayoutPanel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtLastUploaded As System.Windows.Forms.TextBox
    Friend WithEvents txtLastDownloaded As System.Windows.Forms.TextBox
    Friend WithEvents btnUploadChanges As System.Windows.Forms.Button
    Friend WithEvents btnGetLatest As System.Windows.Forms.Button

End Class
End Namespace
