Namespace Node.Devices.Niagara
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctNiagaraLicense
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
        Me.btnShowLicenseProperties = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpLicense = New System.Windows.Forms.GroupBox
        Me.btnImportLicenseProperties = New System.Windows.Forms.Button
        Me.cbxLicenseFileName = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.grpLicense.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnShowLicenseProperties
        '
        Me.btnShowLicenseProperties.Location = New System.Drawing.Point(8, 58)
        Me.btnShowLicenseProperties.Name = "btnShowLicenseProperties"
        Me.btnShowLicenseProperties.Size = New System.Drawing.Size(143, 23)
        Me.btnShowLicenseProperties.TabIndex = 3
        Me.btnShowLicenseProperties.Text = "Show License Properties"
        Me.btnShowLicenseProperties.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(377, 46)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "The Niagara license information can be stored on the Properties page on the Licen" & _
            "se sub-tab."
        '
        'grpLicense
        '
        Me.grpLicense.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLicense.Controls.Add(Me.btnImportLicenseProperties)
        Me.grpLicense.Controls.Add(Me.cbxLicenseFileName)
        Me.grpLicense.Controls.Add(Me.Label3)
        Me.grpLicense.Controls.Add(Me.Label2)
        Me.grpLicense.Location = New System.Drawing.Point(6, 107)
        Me.grpLicense.Name = "grpLicense"
        Me.grpLicense.Size = New System.Drawing.Size(370, 137)
        Me.grpLicense.TabIndex = 4
        Me.grpLicense.TabStop = False
        Me.grpLicense.Text = "Import License Information"
        '
        'btnImportLicenseProperties
        '
        Me.btnImportLicenseProperties.Enabled = False
        Me.btnImportLicenseProperties.Location = New System.Drawing.Point(7, 101)
        Me.btnImportLicenseProperties.Name = "btnImportLicenseProperties"
        Me.btnImportLicenseProperties.Size = New System.Drawing.Size(143, 23)
        Me.btnImportLicenseProperties.TabIndex = 12
        Me.btnImportLicenseProperties.Text = "Import License Properties"
        Me.btnImportLicenseProperties.UseVisualStyleBackColor = True
        '
        'cbxLicenseFileName
        '
        Me.cbxLicenseFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxLicenseFileName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxLicenseFileName.FormattingEnabled = True
        Me.cbxLicenseFileName.Location = New System.Drawing.Point(80, 65)
        Me.cbxLicenseFileName.MaximumSize = New System.Drawing.Size(350, 0)
        Me.cbxLicenseFileName.Name = "cbxLicenseFileName"
        Me.cbxLicenseFileName.Size = New System.Drawing.Size(284, 21)
        Me.cbxLicenseFileName.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "License File:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(6, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(358, 36)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "If you copy the license file from Niagara to the Files tab of this device, you ca" & _
            "n import the information."
        '
        'VeltaLiaTabPageUctNiagaraLicense
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnShowLicenseProperties)
        Me.Controls.Add(Me.grpLicense)
        Me.Controls.Add(Me.Label1)
        Me.Name = "VeltaLiaTabPageUctNiagaraLicense"
        Me.Size = New System.Drawing.Size(383, 398)
        Me.grpLicense.ResumeLayout(False)
        Me.grpLicense.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnShowLicenseProperties As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpLicense As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnImportLicenseProperties As System.Windows.Forms.Button
    Friend WithEvents cbxLicenseFileName As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
End Namespace
