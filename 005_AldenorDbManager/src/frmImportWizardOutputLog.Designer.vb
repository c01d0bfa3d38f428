Partial Public Class frmImportWizardOutputLog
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
  Friend WithEvents rtfResults As System.Windows.Forms.RichTextBox
  Friend WithEvents lblResultHeader As System.Windows.Forms.Label
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.rtfResults = New System.Windows.Forms.RichTextBox()
    Me.lblResultHeader = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'rtfResults
    '
    Me.rtfResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.rtfResults.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.rtfResults.Location = New System.Drawing.Point(8, 32)
    Me.rtfResults.Name = "rtfResults"
    Me.rtfResults.ReadOnly = True
    Me.rtfResults.Size = New System.Drawing.Size(776, 344)
    Me.rtfResults.TabIndex = 0
    Me.rtfResults.Text = ""
    '
    'lblResultHeader
    '
    Me.lblResultHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblResultHeader.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblResultHeader.Location = New System.Drawing.Point(8, 8)
    Me.lblResultHeader.Name = "lblResultHeader"
    Me.lblResultHeader.Size = New System.Drawing.Size(776, 23)
    Me.lblResultHeader.TabIndex = 1
    Me.lblResultHeader.Text = "lblResultHeader"
    Me.lblResultHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'frmImportWizardOutputLog
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(792, 382)
    Me.Controls.Add(Me.lblResultHeader)
    Me.Controls.Add(Me.rtfResults)
    Me.Name = "frmImportWizardOutputLog"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Import Wizard Results"
    Me.ResumeLayout(False)

  End Sub

End Class
