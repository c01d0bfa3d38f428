Partial Public Class frmImportWizardActionAdd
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
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents txtActionName As Aldenor.IO.LabeledTextBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents lbxActionTypeGroups As System.Windows.Forms.ListBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents lbxActionTypes As System.Windows.Forms.ListBox
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.txtActionName = New Aldenor.IO.LabeledTextBox()
    Me.btnOK = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.lbxActionTypes = New System.Windows.Forms.ListBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.lbxActionTypeGroups = New System.Windows.Forms.ListBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'txtActionName
    '
    Me.txtActionName.CaptionSpacing = 4
    Me.txtActionName.LabelText = "Action Name:"
    Me.txtActionName.Location = New System.Drawing.Point(3, 8)
    Me.txtActionName.MaxLength = 32767
    Me.txtActionName.Name = "txtActionName"
    Me.txtActionName.ReadOnly = False
    Me.txtActionName.Size = New System.Drawing.Size(256, 24)
    Me.txtActionName.TabIndex = 5
    Me.txtActionName.TextboxGridWidth = 8
    '
    'btnOK
    '
    Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.btnOK.Enabled = False
    Me.btnOK.Location = New System.Drawing.Point(125, 311)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(75, 23)
    Me.btnOK.TabIndex = 6
    Me.btnOK.Text = "OK"
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Location = New System.Drawing.Point(205, 311)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(75, 23)
    Me.btnCancel.TabIndex = 7
    Me.btnCancel.Text = "Cancel"
    '
    'lbxActionTypes
    '
    Me.lbxActionTypes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lbxActionTypes.Location = New System.Drawing.Point(11, 176)
    Me.lbxActionTypes.Name = "lbxActionTypes"
    Me.lbxActionTypes.Size = New System.Drawing.Size(269, 121)
    Me.lbxActionTypes.TabIndex = 9
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(8, 160)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(67, 13)
    Me.Label1.TabIndex = 11
    Me.Label1.Text = "Action Type:"
    '
    'lbxActionTypeGroups
    '
    Me.lbxActionTypeGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lbxActionTypeGroups.Location = New System.Drawing.Point(11, 59)
    Me.lbxActionTypeGroups.Name = "lbxActionTypeGroups"
    Me.lbxActionTypeGroups.Size = New System.Drawing.Size(269, 82)
    Me.lbxActionTypeGroups.TabIndex = 12
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(8, 43)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(72, 13)
    Me.Label2.TabIndex = 13
    Me.Label2.Text = "Action Group:"
    '
    'frmImportWizardActionAdd
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(287, 343)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.lbxActionTypeGroups)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.lbxActionTypes)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnOK)
    Me.Controls.Add(Me.txtActionName)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmImportWizardActionAdd"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Add Import Wizard Action"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
