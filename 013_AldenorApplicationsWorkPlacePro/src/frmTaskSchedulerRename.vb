''' <summary>
''' Asks for a new display name of a scheduled task, without the "WPU-" prefix.
''' </summary>
Public Class frmTaskSchedulerRename
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.txtTaskName = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lblTaskName.Location = New System.Drawing.Point(8, 12)
        Me.lblTaskName.Size = New System.Drawing.Size(72, 16)
        Me.lblTaskName.Text = "Task Name:"
        Me.txtTaskName.Location = New System.Drawing.Point(80, 8)
        Me.txtTaskName.Size = New System.Drawing.Size(248, 20)
        Me.txtTaskName.TabIndex = 0
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(168, 40)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(253, 40)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(336, 72)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblTaskName, Me.txtTaskName, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Rename Task"
        Me.ResumeLayout(False)
    End Sub

    Public Property TaskName() As String
        Get
            Return txtTaskName.Text
        End Get
        Set(ByVal Value As String)
            txtTaskName.Text = Value
        End Set
    End Property

End Class
