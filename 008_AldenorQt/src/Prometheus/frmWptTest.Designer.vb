Namespace Prometheus
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWptTest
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
        Me.fnbWptDrawing = New Aldenor.IO.FileNameBrowser()
        Me.btnScanDrawing = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'fnbWptDrawing
        '
        Me.fnbWptDrawing.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbWptDrawing.CheckFileExists = True
        Me.fnbWptDrawing.FileName = ""
        Me.fnbWptDrawing.FolderName = ""
        Me.fnbWptDrawing.LabelText = "WPT Drawing File:"
        Me.fnbWptDrawing.Location = New System.Drawing.Point(2, 3)
        Me.fnbWptDrawing.Name = "fnbWptDrawing"
        Me.fnbWptDrawing.OpenDialogFilter = "Wpt Files (*.vsd)|*.vsd"
        Me.fnbWptDrawing.OpenDialogTitle = "Select a File"
        Me.fnbWptDrawing.Size = New System.Drawing.Size(553, 24)
        Me.fnbWptDrawing.TabIndex = 0
        '
        'btnScanDrawing
        '
        Me.btnScanDrawing.Location = New System.Drawing.Point(238, 96)
        Me.btnScanDrawing.Name = "btnScanDrawing"
        Me.btnScanDrawing.Size = New System.Drawing.Size(115, 23)
        Me.btnScanDrawing.TabIndex = 1
        Me.btnScanDrawing.Text = "Scan Drawing"
        Me.btnScanDrawing.UseVisualStyleBackColor = True
        '
        'frmWptTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(567, 277)
        Me.Controls.Add(Me.btnScanDrawing)
        Me.Controls.Add(Me.fnbWptDrawing)
        Me.Name = "frmWptTest"
        Me.Text = "WorkPlace Tech Test"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fnbWptDrawing As Aldenor.IO.FileNameBrowser
    Friend WithEvents btnScanDrawing As System.Windows.Forms.Button
End Class
End Namespace
