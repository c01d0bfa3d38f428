Namespace Node.Devices.Niagara
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormNiagaraEsScreenCapture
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
        Me.btnCaptureScreens = New System.Windows.Forms.Button
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.btnLogin = New System.Windows.Forms.Button
        Me.txtWebBrowserUrl = New System.Windows.Forms.TextBox
        Me.txtWebBrowserStatus = New System.Windows.Forms.TextBox
        Me.nudPauseSeconds = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.nudTimeout = New System.Windows.Forms.NumericUpDown
        Me.cbxUrl = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.optScreensAll = New System.Windows.Forms.RadioButton
        Me.optScreensSelected = New System.Windows.Forms.RadioButton
        Me.pbScreens = New System.Windows.Forms.ProgressBar
        CType(Me.nudPauseSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCaptureScreens
        '
        Me.btnCaptureScreens.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCaptureScreens.Enabled = False
        Me.btnCaptureScreens.Location = New System.Drawing.Point(815, 8)
        Me.btnCaptureScreens.Name = "btnCaptureScreens"
        Me.btnCaptureScreens.Size = New System.Drawing.Size(107, 23)
        Me.btnCaptureScreens.TabIndex = 2
        Me.btnCaptureScreens.Text = "Capture Screens"
        Me.btnCaptureScreens.UseVisualStyleBackColor = True
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebBrowser1.Location = New System.Drawing.Point(12, 127)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(910, 20)
        Me.WebBrowser1.TabIndex = 3
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(269, 6)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(75, 23)
        Me.btnLogin.TabIndex = 4
        Me.btnLogin.Text = "Login to ES"
        Me.btnLogin.UseVisualStyleBackColor = True
        '
        'txtWebBrowserUrl
        '
        Me.txtWebBrowserUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWebBrowserUrl.Location = New System.Drawing.Point(307, 41)
        Me.txtWebBrowserUrl.Name = "txtWebBrowserUrl"
        Me.txtWebBrowserUrl.ReadOnly = True
        Me.txtWebBrowserUrl.Size = New System.Drawing.Size(477, 20)
        Me.txtWebBrowserUrl.TabIndex = 5
        '
        'txtWebBrowserStatus
        '
        Me.txtWebBrowserStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWebBrowserStatus.Location = New System.Drawing.Point(790, 41)
        Me.txtWebBrowserStatus.Name = "txtWebBrowserStatus"
        Me.txtWebBrowserStatus.ReadOnly = True
        Me.txtWebBrowserStatus.Size = New System.Drawing.Size(132, 20)
        Me.txtWebBrowserStatus.TabIndex = 6
        '
        'nudPauseSeconds
        '
        Me.nudPauseSeconds.Location = New System.Drawing.Point(405, 8)
        Me.nudPauseSeconds.Name = "nudPauseSeconds"
        Me.nudPauseSeconds.Size = New System.Drawing.Size(34, 20)
        Me.nudPauseSeconds.TabIndex = 17
        Me.nudPauseSeconds.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(359, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Pause:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(457, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Timeout:"
        '
        'nudTimeout
        '
        Me.nudTimeout.Location = New System.Drawing.Point(511, 8)
        Me.nudTimeout.Name = "nudTimeout"
        Me.nudTimeout.Size = New System.Drawing.Size(45, 20)
        Me.nudTimeout.TabIndex = 19
        Me.nudTimeout.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'cbxUrl
        '
        Me.cbxUrl.FormattingEnabled = True
        Me.cbxUrl.Location = New System.Drawing.Point(105, 7)
        Me.cbxUrl.Name = "cbxUrl"
        Me.cbxUrl.Size = New System.Drawing.Size(158, 21)
        Me.cbxUrl.TabIndex = 22
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "URL/IP Address:"
        '
        'optScreensAll
        '
        Me.optScreensAll.AutoSize = True
        Me.optScreensAll.Checked = True
        Me.optScreensAll.Location = New System.Drawing.Point(586, 8)
        Me.optScreensAll.Name = "optScreensAll"
        Me.optScreensAll.Size = New System.Drawing.Size(78, 17)
        Me.optScreensAll.TabIndex = 23
        Me.optScreensAll.TabStop = True
        Me.optScreensAll.Text = "All Screens"
        Me.optScreensAll.UseVisualStyleBackColor = True
        '
        'optScreensSelected
        '
        Me.optScreensSelected.AutoSize = True
        Me.optScreensSelected.Location = New System.Drawing.Point(670, 8)
        Me.optScreensSelected.Name = "optScreensSelected"
        Me.optScreensSelected.Size = New System.Drawing.Size(109, 17)
        Me.optScreensSelected.TabIndex = 24
        Me.optScreensSelected.Text = "Selected Screens"
        Me.optScreensSelected.UseVisualStyleBackColor = True
        '
        'pbScreens
        '
        Me.pbScreens.Location = New System.Drawing.Point(12, 41)
        Me.pbScreens.Name = "pbScreens"
        Me.pbScreens.Size = New System.Drawing.Size(289, 20)
        Me.pbScreens.TabIndex = 25
        '
        'VeltaLiaFormNiagaraEsScreenCapture
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(934, 71)
        Me.Controls.Add(Me.pbScreens)
        Me.Controls.Add(Me.optScreensSelected)
        Me.Controls.Add(Me.optScreensAll)
        Me.Controls.Add(Me.cbxUrl)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.nudTimeout)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nudPauseSeconds)
        Me.Controls.Add(Me.txtWebBrowserStatus)
        Me.Controls.Add(Me.txtWebBrowserUrl)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.btnCaptureScreens)
        Me.Name = "VeltaLiaFormNiagaraEsScreenCapture"
        Me.Text = "ES Screen Snapper"
        CType(Me.nudPauseSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCaptureScreens As System.Windows.Forms.Button
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents txtWebBrowserUrl As System.Windows.Forms.TextBox
    Friend WithEvents txtWebBrowserStatus As System.Windows.Forms.TextBox
    Friend WithEvents nudPauseSeconds As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nudTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbxUrl As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents optScreensAll As System.Windows.Forms.RadioButton
    Friend WithEvents optScreensSelected As System.Windows.Forms.RadioButton
    Friend WithEvents pbScreens As System.Windows.Forms.ProgressBar
End Class
End Namespace
