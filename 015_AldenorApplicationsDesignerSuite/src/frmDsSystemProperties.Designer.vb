<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDsSystemProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbpSummary As System.Windows.Forms.TabPage
    Friend WithEvents tbpSystemProperties As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSummaryTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtSummaryAuthor As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSummarySubject As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSummaryKeywords As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSummaryComments As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents SystemProperties As uctDsSystemProperties

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbpSummary = New System.Windows.Forms.TabPage
        Me.txtSummaryComments = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtSummaryKeywords = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtSummarySubject = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtSummaryAuthor = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtSummaryTitle = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbpSystemProperties = New System.Windows.Forms.TabPage
        Me.SystemProperties = New Aldenor.Applications.DesignerSuite.uctDsSystemProperties
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.tbpSummary.SuspendLayout()
        Me.tbpSystemProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpSummary)
        Me.TabControl1.Controls.Add(Me.tbpSystemProperties)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(568, 328)
        Me.TabControl1.TabIndex = 0
        '
        'tbpSummary
        '
        Me.tbpSummary.Controls.Add(Me.txtSummaryComments)
        Me.tbpSummary.Controls.Add(Me.Label5)
        Me.tbpSummary.Controls.Add(Me.txtSummaryKeywords)
        Me.tbpSummary.Controls.Add(Me.Label4)
        Me.tbpSummary.Controls.Add(Me.txtSummarySubject)
        Me.tbpSummary.Controls.Add(Me.Label3)
        Me.tbpSummary.Controls.Add(Me.txtSummaryAuthor)
        Me.tbpSummary.Controls.Add(Me.Label2)
        Me.tbpSummary.Controls.Add(Me.txtSummaryTitle)
        Me.tbpSummary.Controls.Add(Me.Label1)
        Me.tbpSummary.Location = New System.Drawing.Point(4, 22)
        Me.tbpSummary.Name = "tbpSummary"
        Me.tbpSummary.Size = New System.Drawing.Size(560, 302)
        Me.tbpSummary.TabIndex = 0
        Me.tbpSummary.Text = "Summary"
        '
        'txtSummaryComments
        '
        Me.txtSummaryComments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSummaryComments.Location = New System.Drawing.Point(112, 152)
        Me.txtSummaryComments.Multiline = True
        Me.txtSummaryComments.Name = "txtSummaryComments"
        Me.txtSummaryComments.Size = New System.Drawing.Size(344, 134)
        Me.txtSummaryComments.TabIndex = 0
        Me.txtSummaryComments.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(40, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Comments:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSummaryKeywords
        '
        Me.txtSummaryKeywords.Location = New System.Drawing.Point(112, 120)
        Me.txtSummaryKeywords.Name = "txtSummaryKeywords"
        Me.txtSummaryKeywords.Size = New System.Drawing.Size(344, 20)
        Me.txtSummaryKeywords.TabIndex = 8
        Me.txtSummaryKeywords.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(40, 122)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Keywords:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSummarySubject
        '
        Me.txtSummarySubject.Location = New System.Drawing.Point(112, 88)
        Me.txtSummarySubject.Name = "txtSummarySubject"
        Me.txtSummarySubject.Size = New System.Drawing.Size(344, 20)
        Me.txtSummarySubject.TabIndex = 6
        Me.txtSummarySubject.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Subject:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSummaryAuthor
        '
        Me.txtSummaryAuthor.Location = New System.Drawing.Point(112, 56)
        Me.txtSummaryAuthor.Name = "txtSummaryAuthor"
        Me.txtSummaryAuthor.Size = New System.Drawing.Size(344, 20)
        Me.txtSummaryAuthor.TabIndex = 3
        Me.txtSummaryAuthor.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Author:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSummaryTitle
        '
        Me.txtSummaryTitle.Location = New System.Drawing.Point(112, 24)
        Me.txtSummaryTitle.Name = "txtSummaryTitle"
        Me.txtSummaryTitle.Size = New System.Drawing.Size(344, 20)
        Me.txtSummaryTitle.TabIndex = 1
        Me.txtSummaryTitle.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Title:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbpSystemProperties
        '
        Me.tbpSystemProperties.Controls.Add(Me.SystemProperties)
        Me.tbpSystemProperties.Location = New System.Drawing.Point(4, 22)
        Me.tbpSystemProperties.Name = "tbpSystemProperties"
        Me.tbpSystemProperties.Size = New System.Drawing.Size(560, 302)
        Me.tbpSystemProperties.TabIndex = 1
        Me.tbpSystemProperties.Text = "System Properties"
        '
        'SystemProperties
        '
        Me.SystemProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SystemProperties.DsGlobals = Nothing
        Me.SystemProperties.Initialized = False
        Me.SystemProperties.Location = New System.Drawing.Point(0, 0)
        Me.SystemProperties.Name = "SystemProperties"
        Me.SystemProperties.PropertyCodeString = ""
        Me.SystemProperties.Size = New System.Drawing.Size(560, 304)
        Me.SystemProperties.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(504, 346)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(424, 346)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'frmDsSystemProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(586, 376)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDsSystemProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System Properties"
        Me.TabControl1.ResumeLayout(False)
        Me.tbpSummary.ResumeLayout(False)
        Me.tbpSystemProperties.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
