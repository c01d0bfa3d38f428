Partial Public Class frmImportWizardActionLLT
  Inherits frmImportWizardAction

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents txtLookupTableName As Aldenor.IO.LabeledTextBox

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtLookupTableName = New Aldenor.IO.LabeledTextBox()
        Me.grpFields.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCopySourceFieldToValue
        '
        Me.btnCopySourceFieldToValue.Location = New System.Drawing.Point(584, 16)
        Me.btnCopySourceFieldToValue.Name = "btnCopySourceFieldToValue"
        Me.btnCopySourceFieldToValue.Visible = False
        '
        'lvxFields
        '
        Me.lvxFields.Location = New System.Drawing.Point(464, 56)
        Me.lvxFields.Name = "lvxFields"
        Me.lvxFields.Size = New System.Drawing.Size(136, 72)
        Me.lvxFields.Visible = False
        '
        'grpFields
        '
        Me.grpFields.Controls.Add(Me.txtLookupTableName)
        Me.grpFields.Name = "grpFields"
        Me.grpFields.Text = "Lookup Table Information"
        Me.grpFields.Controls.SetChildIndex(Me.txtLookupTableName, 0)
        Me.grpFields.Controls.SetChildIndex(Me.lvxFields, 0)
        Me.grpFields.Controls.SetChildIndex(Me.lvSourceFields, 0)
        Me.grpFields.Controls.SetChildIndex(Me.btnCopySourceFieldToValue, 0)
        '
        'txtLookupTableName
        '
        Me.txtLookupTableName.CaptionSpacing = 4
        Me.txtLookupTableName.LabelText = "Lookup Table Name:"
        Me.txtLookupTableName.Location = New System.Drawing.Point(48, 48)
        Me.txtLookupTableName.MaxLength = 32767
        Me.txtLookupTableName.Name = "txtLookupTableName"
        Me.txtLookupTableName.ReadOnly = False
        Me.txtLookupTableName.Size = New System.Drawing.Size(280, 24)
        Me.txtLookupTableName.TabIndex = 19
        Me.txtLookupTableName.TextboxGridWidth = 8
        '
        'frmImportWizardActionLLT
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.Name = "frmImportWizardActionLLT"
        Me.grpFields.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
