Namespace UI.Tools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWorkPlaceTechClose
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.lvApplicationFiles = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(591, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "The following files were added or modified in WorkPlace Tech and need to be recap" & _
            "tured into the Aldenor Studio Project:"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(609, 406)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(138, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "Recapture Selected Files"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lvApplicationFiles
        '
        Me.lvApplicationFiles.AlwaysShowSelection = False
        Me.lvApplicationFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvApplicationFiles.ArrowDownName = ""
        Me.lvApplicationFiles.ArrowUpName = ""
        Me.lvApplicationFiles.CheckBoxes = True
        Me.lvApplicationFiles.LastColumnClicked = -1
        Me.lvApplicationFiles.Location = New System.Drawing.Point(12, 38)
        Me.lvApplicationFiles.Name = "lvApplicationFiles"
        Me.lvApplicationFiles.Size = New System.Drawing.Size(735, 362)
        Me.lvApplicationFiles.TabIndex = 7
        Me.lvApplicationFiles.UseCompatibleStateImageBehavior = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 406)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(321, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "If you uncheck any modified files, those changes will be discarded."
        '
        'frmWorkPlaceTechClose
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(759, 441)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lvApplicationFiles)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmWorkPlaceTechClose"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reimport WorkPlace Tech Applications"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvApplicationFiles As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
