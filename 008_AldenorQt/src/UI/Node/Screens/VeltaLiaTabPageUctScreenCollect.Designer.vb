Namespace UI.Node.Screens
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctScreenCollect
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VeltaLiaTabPageUctScreenCollect))
        Me.optImageShowProofSheet = New System.Windows.Forms.RadioButton
        Me.optImageShowBackground = New System.Windows.Forms.RadioButton
        Me.optImageShowScreenCapture = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optScreensAll = New System.Windows.Forms.RadioButton
        Me.optScreensSelected = New System.Windows.Forms.RadioButton
        Me.btnPrint = New System.Windows.Forms.Button
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.btnPrintPreview = New System.Windows.Forms.Button
        Me.btnPageSetup = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'optImageShowProofSheet
        '
        Me.optImageShowProofSheet.AutoSize = True
        Me.optImageShowProofSheet.Location = New System.Drawing.Point(18, 42)
        Me.optImageShowProofSheet.Name = "optImageShowProofSheet"
        Me.optImageShowProofSheet.Size = New System.Drawing.Size(81, 17)
        Me.optImageShowProofSheet.TabIndex = 0
        Me.optImageShowProofSheet.Text = "Proof Sheet"
        Me.optImageShowProofSheet.UseVisualStyleBackColor = True
        '
        'optImageShowBackground
        '
        Me.optImageShowBackground.AutoSize = True
        Me.optImageShowBackground.Location = New System.Drawing.Point(18, 65)
        Me.optImageShowBackground.Name = "optImageShowBackground"
        Me.optImageShowBackground.Size = New System.Drawing.Size(115, 17)
        Me.optImageShowBackground.TabIndex = 2
        Me.optImageShowBackground.Text = "Background Image"
        Me.optImageShowBackground.UseVisualStyleBackColor = True
        '
        'optImageShowScreenCapture
        '
        Me.optImageShowScreenCapture.AutoSize = True
        Me.optImageShowScreenCapture.Checked = True
        Me.optImageShowScreenCapture.Location = New System.Drawing.Point(18, 19)
        Me.optImageShowScreenCapture.Name = "optImageShowScreenCapture"
        Me.optImageShowScreenCapture.Size = New System.Drawing.Size(99, 17)
        Me.optImageShowScreenCapture.TabIndex = 3
        Me.optImageShowScreenCapture.TabStop = True
        Me.optImageShowScreenCapture.Text = "Screen Capture"
        Me.optImageShowScreenCapture.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optImageShowScreenCapture)
        Me.GroupBox1.Controls.Add(Me.optImageShowProofSheet)
        Me.GroupBox1.Controls.Add(Me.optImageShowBackground)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(170, 96)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Images to Collect"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optScreensAll)
        Me.GroupBox2.Controls.Add(Me.optScreensSelected)
        Me.GroupBox2.Location = New System.Drawing.Point(179, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(170, 96)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Screens to Collect From"
        '
        'optScreensAll
        '
        Me.optScreensAll.AutoSize = True
        Me.optScreensAll.Checked = True
        Me.optScreensAll.Location = New System.Drawing.Point(18, 29)
        Me.optScreensAll.Name = "optScreensAll"
        Me.optScreensAll.Size = New System.Drawing.Size(78, 17)
        Me.optScreensAll.TabIndex = 3
        Me.optScreensAll.TabStop = True
        Me.optScreensAll.Text = "All Screens"
        Me.optScreensAll.UseVisualStyleBackColor = True
        '
        'optScreensSelected
        '
        Me.optScreensSelected.AutoSize = True
        Me.optScreensSelected.Location = New System.Drawing.Point(18, 52)
        Me.optScreensSelected.Name = "optScreensSelected"
        Me.optScreensSelected.Size = New System.Drawing.Size(109, 17)
        Me.optScreensSelected.TabIndex = 0
        Me.optScreensSelected.Text = "Selected Screens"
        Me.optScreensSelected.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(241, 126)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 6
        Me.btnPrint.Text = "Print..."
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'PrintDocument1
        '
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.AllowSelection = True
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'PageSetupDialog1
        '
        Me.PageSetupDialog1.Document = Me.PrintDocument1
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.Location = New System.Drawing.Point(126, 126)
        Me.btnPrintPreview.Name = "btnPrintPreview"
        Me.btnPrintPreview.Size = New System.Drawing.Size(109, 23)
        Me.btnPrintPreview.TabIndex = 7
        Me.btnPrintPreview.Text = "Print Preview..."
        Me.btnPrintPreview.UseVisualStyleBackColor = True
        '
        'btnPageSetup
        '
        Me.btnPageSetup.Location = New System.Drawing.Point(11, 126)
        Me.btnPageSetup.Name = "btnPageSetup"
        Me.btnPageSetup.Size = New System.Drawing.Size(109, 23)
        Me.btnPageSetup.TabIndex = 8
        Me.btnPageSetup.Text = "Page Setup..."
        Me.btnPageSetup.UseVisualStyleBackColor = True
        '
        'VeltaLiaTabPageUctScreenCollect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.btnPageSetup)
        Me.Controls.Add(Me.btnPrintPreview)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "VeltaLiaTabPageUctScreenCollect"
        Me.Size = New System.Drawing.Size(403, 426)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents optImageShowProofSheet As System.Windows.Forms.RadioButton
    Friend WithEvents optImageShowBackground As System.Windows.Forms.RadioButton
    Friend WithEvents optImageShowScreenCapture As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optScreensAll As System.Windows.Forms.RadioButton
    Friend WithEvents optScreensSelected As System.Windows.Forms.RadioButton
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents btnPrintPreview As System.Windows.Forms.Button
    Friend WithEvents btnPageSetup As System.Windows.Forms.Button

End Class
End Namespace
