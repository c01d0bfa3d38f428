<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDsPartPropertiesController
    Inherits Aldenor.Applications.DesignerSuite.frmDsPartProperties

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
        Me.btnAutoInsert = New System.Windows.Forms.Button
        Me.chkShowGroundMsg = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtPanel = New System.Windows.Forms.TextBox
        Me.txtLocation = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.chkShowPanel = New System.Windows.Forms.CheckBox
        Me.chkShowLocation = New System.Windows.Forms.CheckBox
        Me.grpShowOnShape.SuspendLayout()
        Me.tabPartInformation.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpShowOnShape
        '
        Me.grpShowOnShape.Controls.Add(Me.chkShowLocation)
        Me.grpShowOnShape.Controls.Add(Me.chkShowPanel)
        Me.grpShowOnShape.Controls.Add(Me.chkShowGroundMsg)
        Me.grpShowOnShape.Size = New System.Drawing.Size(112, 196)
        Me.grpShowOnShape.Controls.SetChildIndex(Me.chkShowGroundMsg, 0)
        Me.grpShowOnShape.Controls.SetChildIndex(Me.chkShowPanel, 0)
        Me.grpShowOnShape.Controls.SetChildIndex(Me.chkShowLocation, 0)
        '
        'tabPartInformation
        '
        Me.tabPartInformation.Controls.Add(Me.txtLocation)
        Me.tabPartInformation.Controls.Add(Me.Label13)
        Me.tabPartInformation.Controls.Add(Me.txtPanel)
        Me.tabPartInformation.Controls.Add(Me.Label12)
        Me.tabPartInformation.Size = New System.Drawing.Size(494, 414)
        Me.tabPartInformation.Controls.SetChildIndex(Me.Label12, 0)
        Me.tabPartInformation.Controls.SetChildIndex(Me.txtPanel, 0)
        Me.tabPartInformation.Controls.SetChildIndex(Me.grpShowOnShape, 0)
        Me.tabPartInformation.Controls.SetChildIndex(Me.Label13, 0)
        Me.tabPartInformation.Controls.SetChildIndex(Me.txtLocation, 0)
        '
        'TabControl1
        '
        Me.TabControl1.Size = New System.Drawing.Size(502, 440)
        '
        'tabTerminals
        '
        Me.tabTerminals.Size = New System.Drawing.Size(494, 414)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(350, 458)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(430, 458)
        '
        'btnAutoInsert
        '
        Me.btnAutoInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAutoInsert.Location = New System.Drawing.Point(12, 458)
        Me.btnAutoInsert.Name = "btnAutoInsert"
        Me.btnAutoInsert.Size = New System.Drawing.Size(84, 23)
        Me.btnAutoInsert.TabIndex = 2
        Me.btnAutoInsert.Text = "Auto Insert..."
        Me.btnAutoInsert.UseVisualStyleBackColor = True
        '
        'chkShowGroundMsg
        '
        Me.chkShowGroundMsg.AutoSize = True
        Me.chkShowGroundMsg.Location = New System.Drawing.Point(8, 168)
        Me.chkShowGroundMsg.Name = "chkShowGroundMsg"
        Me.chkShowGroundMsg.Size = New System.Drawing.Size(84, 17)
        Me.chkShowGroundMsg.TabIndex = 27
        Me.chkShowGroundMsg.Text = "Ground Msg"
        Me.chkShowGroundMsg.UseVisualStyleBackColor = True
        Me.chkShowGroundMsg.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(85, 291)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(37, 13)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "Panel:"
        '
        'txtPanel
        '
        Me.txtPanel.Location = New System.Drawing.Point(128, 288)
        Me.txtPanel.Name = "txtPanel"
        Me.txtPanel.Size = New System.Drawing.Size(210, 20)
        Me.txtPanel.TabIndex = 28
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(128, 312)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(210, 20)
        Me.txtLocation.TabIndex = 30
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(71, 313)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(51, 13)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "Location:"
        '
        'chkShowPanel
        '
        Me.chkShowPanel.AutoSize = True
        Me.chkShowPanel.Location = New System.Drawing.Point(8, 120)
        Me.chkShowPanel.Name = "chkShowPanel"
        Me.chkShowPanel.Size = New System.Drawing.Size(53, 17)
        Me.chkShowPanel.TabIndex = 28
        Me.chkShowPanel.Text = "Panel"
        Me.chkShowPanel.UseVisualStyleBackColor = True
        '
        'chkShowLocation
        '
        Me.chkShowLocation.AutoSize = True
        Me.chkShowLocation.Location = New System.Drawing.Point(8, 144)
        Me.chkShowLocation.Name = "chkShowLocation"
        Me.chkShowLocation.Size = New System.Drawing.Size(67, 17)
        Me.chkShowLocation.TabIndex = 29
        Me.chkShowLocation.Text = "Location"
        Me.chkShowLocation.UseVisualStyleBackColor = True
        '
        'frmDsPartPropertiesController
        '
        Me.ClientSize = New System.Drawing.Size(520, 492)
        Me.Controls.Add(Me.btnAutoInsert)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MinimumSize = New System.Drawing.Size(528, 526)
        Me.Name = "frmDsPartPropertiesController"
        Me.Controls.SetChildIndex(Me.btnAutoInsert, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.TabControl1, 0)
        Me.grpShowOnShape.ResumeLayout(False)
        Me.grpShowOnShape.PerformLayout()
        Me.tabPartInformation.ResumeLayout(False)
        Me.tabPartInformation.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAutoInsert As System.Windows.Forms.Button
    Friend WithEvents chkShowGroundMsg As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowLocation As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPanel As System.Windows.Forms.CheckBox
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtPanel As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label

End Class
