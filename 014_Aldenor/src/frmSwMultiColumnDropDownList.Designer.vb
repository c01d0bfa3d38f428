<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSwMultiColumnDropDownList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.lblSecondaryColumn = New System.Windows.Forms.Label()
        Me.txtSecondaryColumn = New System.Windows.Forms.TextBox()
        Me.panBackground = New System.Windows.Forms.Panel()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panBackground.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(-1, -1)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(288, 262)
        Me.DataGridView1.TabIndex = 0
        '
        'lblSecondaryColumn
        '
        Me.lblSecondaryColumn.AutoSize = True
        Me.lblSecondaryColumn.Location = New System.Drawing.Point(90, 127)
        Me.lblSecondaryColumn.Name = "lblSecondaryColumn"
        Me.lblSecondaryColumn.Size = New System.Drawing.Size(103, 13)
        Me.lblSecondaryColumn.TabIndex = 1
        Me.lblSecondaryColumn.Text = "lblSecondaryColumn"
        Me.lblSecondaryColumn.Visible = False
        '
        'txtSecondaryColumn
        '
        Me.txtSecondaryColumn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtSecondaryColumn.Location = New System.Drawing.Point(63, 183)
        Me.txtSecondaryColumn.Name = "txtSecondaryColumn"
        Me.txtSecondaryColumn.Size = New System.Drawing.Size(150, 20)
        Me.txtSecondaryColumn.TabIndex = 2
        Me.txtSecondaryColumn.Text = "txtSecondaryColumn"
        Me.txtSecondaryColumn.Visible = False
        '
        'panBackground
        '
        Me.panBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panBackground.Controls.Add(Me.lblSecondaryColumn)
        Me.panBackground.Controls.Add(Me.txtSecondaryColumn)
        Me.panBackground.Controls.Add(Me.DataGridView1)
        Me.panBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panBackground.Location = New System.Drawing.Point(0, 0)
        Me.panBackground.Name = "panBackground"
        Me.panBackground.Size = New System.Drawing.Size(292, 266)
        Me.panBackground.TabIndex = 3
        '
        'frmSwMultiColumnDropDownList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.panBackground)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSwMultiColumnDropDownList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Make Your Selection"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panBackground.ResumeLayout(False)
        Me.panBackground.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents lblSecondaryColumn As System.Windows.Forms.Label
    Friend WithEvents txtSecondaryColumn As System.Windows.Forms.TextBox
    Friend WithEvents panBackground As System.Windows.Forms.Panel
End Class
