<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormLicenseAccounts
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
        Me.components = New System.ComponentModel.Container
        Me.lvLicenseAccounts = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.btnCreateNew = New System.Windows.Forms.Button
        Me.nudCreateNAccounts = New System.Windows.Forms.NumericUpDown
        Me.grpNewAccounts = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.nudCreateNAccounts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpNewAccounts.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvLicenseAccounts
        '
        Me.lvLicenseAccounts.AlwaysShowSelection = False
        Me.lvLicenseAccounts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvLicenseAccounts.ArrowDownName = ""
        Me.lvLicenseAccounts.ArrowUpName = ""
        Me.lvLicenseAccounts.ColumnSortingDisabled = False
        Me.lvLicenseAccounts.FullRowSelect = True
        Me.lvLicenseAccounts.LastColumnClicked = -1
        Me.lvLicenseAccounts.Location = New System.Drawing.Point(12, 12)
        Me.lvLicenseAccounts.Name = "lvLicenseAccounts"
        Me.lvLicenseAccounts.Size = New System.Drawing.Size(720, 381)
        Me.lvLicenseAccounts.TabIndex = 2
        Me.lvLicenseAccounts.UseCompatibleStateImageBehavior = False
        Me.lvLicenseAccounts.View = System.Windows.Forms.View.Details
        '
        'btnCreateNew
        '
        Me.btnCreateNew.Location = New System.Drawing.Point(173, 18)
        Me.btnCreateNew.Name = "btnCreateNew"
        Me.btnCreateNew.Size = New System.Drawing.Size(124, 23)
        Me.btnCreateNew.TabIndex = 3
        Me.btnCreateNew.Text = "Create New Accounts"
        Me.btnCreateNew.UseVisualStyleBackColor = True
        '
        'nudCreateNAccounts
        '
        Me.nudCreateNAccounts.Location = New System.Drawing.Point(119, 19)
        Me.nudCreateNAccounts.Name = "nudCreateNAccounts"
        Me.nudCreateNAccounts.Size = New System.Drawing.Size(48, 20)
        Me.nudCreateNAccounts.TabIndex = 4
        Me.nudCreateNAccounts.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'grpNewAccounts
        '
        Me.grpNewAccounts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpNewAccounts.Controls.Add(Me.Label1)
        Me.grpNewAccounts.Controls.Add(Me.btnCreateNew)
        Me.grpNewAccounts.Controls.Add(Me.nudCreateNAccounts)
        Me.grpNewAccounts.Location = New System.Drawing.Point(418, 399)
        Me.grpNewAccounts.Name = "grpNewAccounts"
        Me.grpNewAccounts.Size = New System.Drawing.Size(314, 51)
        Me.grpNewAccounts.TabIndex = 5
        Me.grpNewAccounts.TabStop = False
        Me.grpNewAccounts.Text = "Create New Accounts"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Number of Accounts:"
        '
        'VeltaLiaFormLicenseAccounts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 462)
        Me.Controls.Add(Me.grpNewAccounts)
        Me.Controls.Add(Me.lvLicenseAccounts)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormLicenseAccounts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Accounts"
        CType(Me.nudCreateNAccounts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNewAccounts.ResumeLayout(False)
        Me.grpNewAccounts.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvLicenseAccounts As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents btnCreateNew As System.Windows.Forms.Button
    Friend WithEvents nudCreateNAccounts As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpNewAccounts As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
