<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormServerFileSize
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
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtVersionFileSize = New System.Windows.Forms.TextBox
        Me.txtActiveFileSize = New System.Windows.Forms.TextBox
        Me.txtTotalSize = New System.Windows.Forms.TextBox
        Me.txtPercentVersionFiles = New System.Windows.Forms.TextBox
        Me.lvProjectSizes = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.txtTotalFileCount = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(64, 297)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Total Size:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 349)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Total Active File Size: "
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 375)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(117, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Total Version File Size: "
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 401)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Percent Version Files: "
        '
        'txtVersionFileSize
        '
        Me.txtVersionFileSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtVersionFileSize.Location = New System.Drawing.Point(127, 372)
        Me.txtVersionFileSize.Name = "txtVersionFileSize"
        Me.txtVersionFileSize.ReadOnly = True
        Me.txtVersionFileSize.Size = New System.Drawing.Size(131, 20)
        Me.txtVersionFileSize.TabIndex = 5
        '
        'txtActiveFileSize
        '
        Me.txtActiveFileSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtActiveFileSize.Location = New System.Drawing.Point(127, 346)
        Me.txtActiveFileSize.Name = "txtActiveFileSize"
        Me.txtActiveFileSize.ReadOnly = True
        Me.txtActiveFileSize.Size = New System.Drawing.Size(131, 20)
        Me.txtActiveFileSize.TabIndex = 6
        '
        'txtTotalSize
        '
        Me.txtTotalSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTotalSize.Location = New System.Drawing.Point(127, 294)
        Me.txtTotalSize.Name = "txtTotalSize"
        Me.txtTotalSize.ReadOnly = True
        Me.txtTotalSize.Size = New System.Drawing.Size(131, 20)
        Me.txtTotalSize.TabIndex = 7
        '
        'txtPercentVersionFiles
        '
        Me.txtPercentVersionFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtPercentVersionFiles.Location = New System.Drawing.Point(127, 398)
        Me.txtPercentVersionFiles.Name = "txtPercentVersionFiles"
        Me.txtPercentVersionFiles.ReadOnly = True
        Me.txtPercentVersionFiles.Size = New System.Drawing.Size(131, 20)
        Me.txtPercentVersionFiles.TabIndex = 8
        '
        'lvProjectSizes
        '
        Me.lvProjectSizes.AlwaysShowSelection = False
        Me.lvProjectSizes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvProjectSizes.ArrowDownName = ""
        Me.lvProjectSizes.ArrowUpName = ""
        Me.lvProjectSizes.ColumnSortingDisabled = False
        Me.lvProjectSizes.LastColumnClicked = -1
        Me.lvProjectSizes.Location = New System.Drawing.Point(12, 12)
        Me.lvProjectSizes.Name = "lvProjectSizes"
        Me.lvProjectSizes.Size = New System.Drawing.Size(705, 276)
        Me.lvProjectSizes.TabIndex = 0
        Me.lvProjectSizes.UseCompatibleStateImageBehavior = False
        '
        'txtTotalFileCount
        '
        Me.txtTotalFileCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTotalFileCount.Location = New System.Drawing.Point(127, 320)
        Me.txtTotalFileCount.Name = "txtTotalFileCount"
        Me.txtTotalFileCount.ReadOnly = True
        Me.txtTotalFileCount.Size = New System.Drawing.Size(131, 20)
        Me.txtTotalFileCount.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(37, 323)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Total File Count:"
        '
        'VeltaLiaFormServerFileSize
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(729, 436)
        Me.Controls.Add(Me.txtTotalFileCount)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtPercentVersionFiles)
        Me.Controls.Add(Me.txtTotalSize)
        Me.Controls.Add(Me.txtActiveFileSize)
        Me.Controls.Add(Me.txtVersionFileSize)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvProjectSizes)
        Me.Name = "VeltaLiaFormServerFileSize"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Server File Size"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvProjectSizes As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtVersionFileSize As System.Windows.Forms.TextBox
    Friend WithEvents txtActiveFileSize As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalSize As System.Windows.Forms.TextBox
    Friend WithEvents txtPercentVersionFiles As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalFileCount As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
