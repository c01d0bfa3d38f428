Partial Public Class frmDataTableView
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

  Friend WithEvents dgvData As System.Windows.Forms.DataGridView
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.dgvData = New System.Windows.Forms.DataGridView()
    CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'dgvData
    '
    Me.dgvData.AllowUserToAddRows = False
    Me.dgvData.AllowUserToDeleteRows = False
    Me.dgvData.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dgvData.Location = New System.Drawing.Point(0, 0)
    Me.dgvData.Name = "dgvData"
    Me.dgvData.Size = New System.Drawing.Size(640, 400)
    Me.dgvData.TabIndex = 0
    '
    'frmDataTableView
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(640, 400)
    Me.Controls.Add(Me.dgvData)
    Me.Name = "frmDataTableView"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

End Class
