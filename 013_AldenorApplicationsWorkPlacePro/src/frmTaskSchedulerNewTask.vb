''' <summary>
''' Asks for the display name of a new scheduled task and the utility file it runs.
''' </summary>
Public Class frmTaskSchedulerNewTask
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.TextBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.txtTaskName = New System.Windows.Forms.TextBox
        Me.lblFileName = New System.Windows.Forms.Label
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lblTaskName.Location = New System.Drawing.Point(8, 12)
        Me.lblTaskName.Size = New System.Drawing.Size(72, 16)
        Me.lblTaskName.Text = "Task Name:"
        Me.txtTaskName.Location = New System.Drawing.Point(80, 8)
        Me.txtTaskName.Size = New System.Drawing.Size(336, 20)
        Me.txtTaskName.TabIndex = 0
        Me.lblFileName.Location = New System.Drawing.Point(8, 40)
        Me.lblFileName.Size = New System.Drawing.Size(72, 16)
        Me.lblFileName.Text = "File:"
        Me.txtFileName.Location = New System.Drawing.Point(80, 36)
        Me.txtFileName.Size = New System.Drawing.Size(304, 20)
        Me.txtFileName.TabIndex = 1
        Me.btnBrowse.Location = New System.Drawing.Point(388, 35)
        Me.btnBrowse.Size = New System.Drawing.Size(28, 22)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "..."
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(256, 68)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(341, 68)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(424, 100)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblTaskName, Me.txtTaskName, Me.lblFileName, Me.txtFileName, Me.btnBrowse, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Task"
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

    Public Property FileName() As String
        Get
            Return txtFileName.Text
        End Get
        Set(ByVal Value As String)
            txtFileName.Text = Value
        End Set
    End Property

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim objFileDialog As New System.Windows.Forms.OpenFileDialog

        objFileDialog.FileName = FileName
        objFileDialog.Title = "Select " & gOemEdition.ApplicationTitle & " File"
        objFileDialog.Filter = "All Utility Files (*.wp?)|*.wp?|Station Status Report (*.wpq)|*.wpq|Backup and Transport (*.wpb)|*.wpb|Data Collection (*.wpc)|*.wpc|Report Generator (*.wpr)|*.wpr|Batch File (*.wph)|*.wph"
        If objFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FileName = objFileDialog.FileName
        End If
        objFileDialog.Dispose()
    End Sub

End Class
