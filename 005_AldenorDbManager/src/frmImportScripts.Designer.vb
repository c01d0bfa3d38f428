Partial Public Class frmImportScripts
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
    Friend WithEvents btnImportScript As System.Windows.Forms.Button
    Friend WithEvents chkInteractive As System.Windows.Forms.CheckBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnImportScript = New System.Windows.Forms.Button
        Me.chkInteractive = New System.Windows.Forms.CheckBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'btnImportScript
        '
        Me.btnImportScript.Location = New System.Drawing.Point(248, 56)
        Me.btnImportScript.Name = "btnImportScript"
        Me.btnImportScript.TabIndex = 5
        Me.btnImportScript.Text = "Run Import Script"
        '
        'chkInteractive
        '
        Me.chkInteractive.Checked = True
        Me.chkInteractive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInteractive.Location = New System.Drawing.Point(32, 56)
        Me.chkInteractive.Name = "chkInteractive"
        Me.chkInteractive.Size = New System.Drawing.Size(184, 24)
        Me.chkInteractive.TabIndex = 7
        Me.chkInteractive.Text = "Run Interactively?"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(456, 24)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.TabIndex = 9
        Me.btnBrowse.Text = "Browse..."
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(24, 24)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(424, 20)
        Me.txtFileName.TabIndex = 10
        Me.txtFileName.Text = ""
        '
        'frmImportScripts
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(554, 266)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.chkInteractive)
        Me.Controls.Add(Me.btnImportScript)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmImportScripts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Run Import Scripts"
        Me.ResumeLayout(False)

    End Sub

End Class
