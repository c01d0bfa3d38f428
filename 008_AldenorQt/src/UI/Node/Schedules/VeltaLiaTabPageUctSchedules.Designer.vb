Namespace UI.Node.Schedules
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctSchedules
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
        Me.btnEditSchedules = New System.Windows.Forms.Button
        Me.grpImportSchedules = New System.Windows.Forms.GroupBox
        Me.btnImportSchedules = New System.Windows.Forms.Button
        Me.cbxImportFromDevice = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnConversionTest = New System.Windows.Forms.Button
        Me.grpConversionTest = New System.Windows.Forms.GroupBox
        Me.grpImportSchedules.SuspendLayout()
        Me.grpConversionTest.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEditSchedules
        '
        Me.btnEditSchedules.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnEditSchedules.Location = New System.Drawing.Point(134, 20)
        Me.btnEditSchedules.Name = "btnEditSchedules"
        Me.btnEditSchedules.Size = New System.Drawing.Size(117, 23)
        Me.btnEditSchedules.TabIndex = 1
        Me.btnEditSchedules.Text = "Edit Schedules..."
        Me.btnEditSchedules.UseVisualStyleBackColor = True
        '
        'grpImportSchedules
        '
        Me.grpImportSchedules.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpImportSchedules.Controls.Add(Me.btnImportSchedules)
        Me.grpImportSchedules.Controls.Add(Me.cbxImportFromDevice)
        Me.grpImportSchedules.Controls.Add(Me.Label1)
        Me.grpImportSchedules.Location = New System.Drawing.Point(20, 70)
        Me.grpImportSchedules.Name = "grpImportSchedules"
        Me.grpImportSchedules.Size = New System.Drawing.Size(345, 93)
        Me.grpImportSchedules.TabIndex = 2
        Me.grpImportSchedules.TabStop = False
        Me.grpImportSchedules.Text = "Import Schedules"
        '
        'btnImportSchedules
        '
        Me.btnImportSchedules.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnImportSchedules.Enabled = False
        Me.btnImportSchedules.Location = New System.Drawing.Point(116, 59)
        Me.btnImportSchedules.Name = "btnImportSchedules"
        Me.btnImportSchedules.Size = New System.Drawing.Size(112, 23)
        Me.btnImportSchedules.TabIndex = 2
        Me.btnImportSchedules.Text = "Import Schedules"
        Me.btnImportSchedules.UseVisualStyleBackColor = True
        '
        'cbxImportFromDevice
        '
        Me.cbxImportFromDevice.FormattingEnabled = True
        Me.cbxImportFromDevice.Location = New System.Drawing.Point(130, 26)
        Me.cbxImportFromDevice.Name = "cbxImportFromDevice"
        Me.cbxImportFromDevice.Size = New System.Drawing.Size(204, 21)
        Me.cbxImportFromDevice.Sorted = True
        Me.cbxImportFromDevice.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Import Schedules From:"
        '
        'btnConversionTest
        '
        Me.btnConversionTest.Location = New System.Drawing.Point(90, 48)
        Me.btnConversionTest.Name = "btnConversionTest"
        Me.btnConversionTest.Size = New System.Drawing.Size(178, 23)
        Me.btnConversionTest.TabIndex = 3
        Me.btnConversionTest.Text = "Lakeside Conversion Test"
        Me.btnConversionTest.UseVisualStyleBackColor = True
        '
        'grpConversionTest
        '
        Me.grpConversionTest.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpConversionTest.Controls.Add(Me.btnConversionTest)
        Me.grpConversionTest.Location = New System.Drawing.Point(20, 167)
        Me.grpConversionTest.Name = "grpConversionTest"
        Me.grpConversionTest.Size = New System.Drawing.Size(345, 100)
        Me.grpConversionTest.TabIndex = 4
        Me.grpConversionTest.TabStop = False
        Me.grpConversionTest.Text = "Conversion Test"
        '
        'VeltaLiaTabPageUctSchedules
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.grpConversionTest)
        Me.Controls.Add(Me.grpImportSchedules)
        Me.Controls.Add(Me.btnEditSchedules)
        Me.Name = "VeltaLiaTabPageUctSchedules"
        Me.Size = New System.Drawing.Size(385, 310)
        Me.grpImportSchedules.ResumeLayout(False)
        Me.grpImportSchedules.PerformLayout()
        Me.grpConversionTest.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnEditSchedules As System.Windows.Forms.Button
    Friend WithEvents grpImportSchedules As System.Windows.Forms.GroupBox
    Friend WithEvents btnImportSchedules As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxImportFromDevice As System.Windows.Forms.ComboBox
    Friend WithEvents btnConversionTest As System.Windows.Forms.Button
    Friend WithEvents grpConversionTest As System.Windows.Forms.GroupBox
End Class
End Namespace
