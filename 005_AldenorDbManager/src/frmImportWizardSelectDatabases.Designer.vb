<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportWizardSelectDatabases
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optApplyDirectly As System.Windows.Forms.RadioButton
    Friend WithEvents optApplyToCopy As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents grpApplyDirectly As System.Windows.Forms.GroupBox
    Friend WithEvents grpApplyToCopy As System.Windows.Forms.GroupBox
    Friend WithEvents fnbApplyToCopyStartAnother As Aldenor.IO.FileNameBrowser
    Friend WithEvents optApplyToCopyStartAnother As System.Windows.Forms.RadioButton
    Friend WithEvents optApplyToCopyStartCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents grpApplyToCopyStart As System.Windows.Forms.GroupBox
    Friend WithEvents grpApplyToCopySave As System.Windows.Forms.GroupBox
    Friend WithEvents optApplyToCopySaveAnother As System.Windows.Forms.RadioButton
    Friend WithEvents fnbApplyToCopySaveAnother As Aldenor.IO.FileNameBrowser
    Friend WithEvents optApplyToCopySaveCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents fnbApplyDirectlyAnother As Aldenor.IO.FileNameBrowser
    Friend WithEvents optApplyDirectlyAnother As System.Windows.Forms.RadioButton
    Friend WithEvents optApplyDirectlyCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents txtApplyDirectlyCurrent As System.Windows.Forms.TextBox
    Friend WithEvents txtApplyToCopyStartCurrent As System.Windows.Forms.TextBox
    Friend WithEvents txtApplyToCopySaveCurrent As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optApplyToCopy = New System.Windows.Forms.RadioButton
        Me.grpApplyToCopy = New System.Windows.Forms.GroupBox
        Me.grpApplyToCopySave = New System.Windows.Forms.GroupBox
        Me.txtApplyToCopySaveCurrent = New System.Windows.Forms.TextBox
        Me.optApplyToCopySaveAnother = New System.Windows.Forms.RadioButton
        Me.fnbApplyToCopySaveAnother = New Aldenor.IO.FileNameBrowser
        Me.optApplyToCopySaveCurrent = New System.Windows.Forms.RadioButton
        Me.grpApplyToCopyStart = New System.Windows.Forms.GroupBox
        Me.txtApplyToCopyStartCurrent = New System.Windows.Forms.TextBox
        Me.optApplyToCopyStartAnother = New System.Windows.Forms.RadioButton
        Me.fnbApplyToCopyStartAnother = New Aldenor.IO.FileNameBrowser
        Me.optApplyToCopyStartCurrent = New System.Windows.Forms.RadioButton
        Me.optApplyDirectly = New System.Windows.Forms.RadioButton
        Me.grpApplyDirectly = New System.Windows.Forms.GroupBox
        Me.txtApplyDirectlyCurrent = New System.Windows.Forms.TextBox
        Me.fnbApplyDirectlyAnother = New Aldenor.IO.FileNameBrowser
        Me.optApplyDirectlyAnother = New System.Windows.Forms.RadioButton
        Me.optApplyDirectlyCurrent = New System.Windows.Forms.RadioButton
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.grpApplyToCopy.SuspendLayout()
        Me.grpApplyToCopySave.SuspendLayout()
        Me.grpApplyToCopyStart.SuspendLayout()
        Me.grpApplyDirectly.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.optApplyToCopy)
        Me.GroupBox1.Controls.Add(Me.grpApplyToCopy)
        Me.GroupBox1.Controls.Add(Me.optApplyDirectly)
        Me.GroupBox1.Controls.Add(Me.grpApplyDirectly)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(680, 328)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Apply Database Updates"
        '
        'optApplyToCopy
        '
        Me.optApplyToCopy.Location = New System.Drawing.Point(16, 112)
        Me.optApplyToCopy.Name = "optApplyToCopy"
        Me.optApplyToCopy.Size = New System.Drawing.Size(288, 16)
        Me.optApplyToCopy.TabIndex = 3
        Me.optApplyToCopy.Text = "Apply Updates to a Copy of a Database and Resave"
        '
        'grpApplyToCopy
        '
        Me.grpApplyToCopy.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpApplyToCopy.Controls.Add(Me.grpApplyToCopySave)
        Me.grpApplyToCopy.Controls.Add(Me.grpApplyToCopyStart)
        Me.grpApplyToCopy.Location = New System.Drawing.Point(8, 112)
        Me.grpApplyToCopy.Name = "grpApplyToCopy"
        Me.grpApplyToCopy.Size = New System.Drawing.Size(664, 208)
        Me.grpApplyToCopy.TabIndex = 4
        Me.grpApplyToCopy.TabStop = False
        '
        'grpApplyToCopySave
        '
        Me.grpApplyToCopySave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpApplyToCopySave.Controls.Add(Me.txtApplyToCopySaveCurrent)
        Me.grpApplyToCopySave.Controls.Add(Me.optApplyToCopySaveAnother)
        Me.grpApplyToCopySave.Controls.Add(Me.fnbApplyToCopySaveAnother)
        Me.grpApplyToCopySave.Controls.Add(Me.optApplyToCopySaveCurrent)
        Me.grpApplyToCopySave.Location = New System.Drawing.Point(8, 112)
        Me.grpApplyToCopySave.Name = "grpApplyToCopySave"
        Me.grpApplyToCopySave.Size = New System.Drawing.Size(648, 80)
        Me.grpApplyToCopySave.TabIndex = 5
        Me.grpApplyToCopySave.TabStop = False
        Me.grpApplyToCopySave.Text = "Save the Resulting Database as"
        '
        'txtApplyToCopySaveCurrent
        '
        Me.txtApplyToCopySaveCurrent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtApplyToCopySaveCurrent.Location = New System.Drawing.Point(136, 24)
        Me.txtApplyToCopySaveCurrent.Name = "txtApplyToCopySaveCurrent"
        Me.txtApplyToCopySaveCurrent.ReadOnly = True
        Me.txtApplyToCopySaveCurrent.Size = New System.Drawing.Size(416, 20)
        Me.txtApplyToCopySaveCurrent.TabIndex = 6
        Me.txtApplyToCopySaveCurrent.Text = ""
        '
        'optApplyToCopySaveAnother
        '
        Me.optApplyToCopySaveAnother.Checked = True
        Me.optApplyToCopySaveAnother.Location = New System.Drawing.Point(16, 48)
        Me.optApplyToCopySaveAnother.Name = "optApplyToCopySaveAnother"
        Me.optApplyToCopySaveAnother.Size = New System.Drawing.Size(120, 16)
        Me.optApplyToCopySaveAnother.TabIndex = 2
        Me.optApplyToCopySaveAnother.TabStop = True
        Me.optApplyToCopySaveAnother.Text = "Another Database:"
        '
        'fnbApplyToCopySaveAnother
        '
        Me.fnbApplyToCopySaveAnother.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbApplyToCopySaveAnother.CheckFileExists = False
        Me.fnbApplyToCopySaveAnother.FileName = ""
        Me.fnbApplyToCopySaveAnother.FolderName = ""
        Me.fnbApplyToCopySaveAnother.LabelText = ""
        Me.fnbApplyToCopySaveAnother.Location = New System.Drawing.Point(136, 44)
        Me.fnbApplyToCopySaveAnother.Name = "fnbApplyToCopySaveAnother"
        Me.fnbApplyToCopySaveAnother.OpenDialogFilter = "All Files (*.mdb)|*.mdb"
        Me.fnbApplyToCopySaveAnother.OpenDialogTitle = "Select a Database File"
        Me.fnbApplyToCopySaveAnother.Size = New System.Drawing.Size(504, 24)
        Me.fnbApplyToCopySaveAnother.TabIndex = 3
        '
        'optApplyToCopySaveCurrent
        '
        Me.optApplyToCopySaveCurrent.Location = New System.Drawing.Point(16, 24)
        Me.optApplyToCopySaveCurrent.Name = "optApplyToCopySaveCurrent"
        Me.optApplyToCopySaveCurrent.Size = New System.Drawing.Size(120, 16)
        Me.optApplyToCopySaveCurrent.TabIndex = 1
        Me.optApplyToCopySaveCurrent.Text = "Current Database:"
        '
        'grpApplyToCopyStart
        '
        Me.grpApplyToCopyStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpApplyToCopyStart.Controls.Add(Me.txtApplyToCopyStartCurrent)
        Me.grpApplyToCopyStart.Controls.Add(Me.optApplyToCopyStartAnother)
        Me.grpApplyToCopyStart.Controls.Add(Me.fnbApplyToCopyStartAnother)
        Me.grpApplyToCopyStart.Controls.Add(Me.optApplyToCopyStartCurrent)
        Me.grpApplyToCopyStart.Location = New System.Drawing.Point(8, 24)
        Me.grpApplyToCopyStart.Name = "grpApplyToCopyStart"
        Me.grpApplyToCopyStart.Size = New System.Drawing.Size(648, 80)
        Me.grpApplyToCopyStart.TabIndex = 4
        Me.grpApplyToCopyStart.TabStop = False
        Me.grpApplyToCopyStart.Text = "Start with a Copy of"
        '
        'txtApplyToCopyStartCurrent
        '
        Me.txtApplyToCopyStartCurrent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtApplyToCopyStartCurrent.Location = New System.Drawing.Point(136, 24)
        Me.txtApplyToCopyStartCurrent.Name = "txtApplyToCopyStartCurrent"
        Me.txtApplyToCopyStartCurrent.ReadOnly = True
        Me.txtApplyToCopyStartCurrent.Size = New System.Drawing.Size(416, 20)
        Me.txtApplyToCopyStartCurrent.TabIndex = 5
        Me.txtApplyToCopyStartCurrent.Text = ""
        '
        'optApplyToCopyStartAnother
        '
        Me.optApplyToCopyStartAnother.Checked = True
        Me.optApplyToCopyStartAnother.Location = New System.Drawing.Point(16, 48)
        Me.optApplyToCopyStartAnother.Name = "optApplyToCopyStartAnother"
        Me.optApplyToCopyStartAnother.Size = New System.Drawing.Size(120, 16)
        Me.optApplyToCopyStartAnother.TabIndex = 2
        Me.optApplyToCopyStartAnother.TabStop = True
        Me.optApplyToCopyStartAnother.Text = "Another Database:"
        '
        'fnbApplyToCopyStartAnother
        '
        Me.fnbApplyToCopyStartAnother.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbApplyToCopyStartAnother.CheckFileExists = True
        Me.fnbApplyToCopyStartAnother.FileName = ""
        Me.fnbApplyToCopyStartAnother.FolderName = ""
        Me.fnbApplyToCopyStartAnother.LabelText = ""
        Me.fnbApplyToCopyStartAnother.Location = New System.Drawing.Point(136, 44)
        Me.fnbApplyToCopyStartAnother.Name = "fnbApplyToCopyStartAnother"
        Me.fnbApplyToCopyStartAnother.OpenDialogFilter = "All Files (*.mdb)|*.mdb"
        Me.fnbApplyToCopyStartAnother.OpenDialogTitle = "Select a Database File"
        Me.fnbApplyToCopyStartAnother.Size = New System.Drawing.Size(504, 24)
        Me.fnbApplyToCopyStartAnother.TabIndex = 3
        '
        'optApplyToCopyStartCurrent
        '
        Me.optApplyToCopyStartCurrent.Location = New System.Drawing.Point(16, 24)
        Me.optApplyToCopyStartCurrent.Name = "optApplyToCopyStartCurrent"
        Me.optApplyToCopyStartCurrent.Size = New System.Drawing.Size(120, 16)
        Me.optApplyToCopyStartCurrent.TabIndex = 1
        Me.optApplyToCopyStartCurrent.Text = "Current Database:"
        '
        'optApplyDirectly
        '
        Me.optApplyDirectly.Checked = True
        Me.optApplyDirectly.Location = New System.Drawing.Point(16, 24)
        Me.optApplyDirectly.Name = "optApplyDirectly"
        Me.optApplyDirectly.Size = New System.Drawing.Size(216, 16)
        Me.optApplyDirectly.TabIndex = 0
        Me.optApplyDirectly.TabStop = True
        Me.optApplyDirectly.Text = "Apply Updates Directly to a Database"
        '
        'grpApplyDirectly
        '
        Me.grpApplyDirectly.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpApplyDirectly.Controls.Add(Me.txtApplyDirectlyCurrent)
        Me.grpApplyDirectly.Controls.Add(Me.fnbApplyDirectlyAnother)
        Me.grpApplyDirectly.Controls.Add(Me.optApplyDirectlyAnother)
        Me.grpApplyDirectly.Controls.Add(Me.optApplyDirectlyCurrent)
        Me.grpApplyDirectly.Location = New System.Drawing.Point(8, 24)
        Me.grpApplyDirectly.Name = "grpApplyDirectly"
        Me.grpApplyDirectly.Size = New System.Drawing.Size(664, 80)
        Me.grpApplyDirectly.TabIndex = 2
        Me.grpApplyDirectly.TabStop = False
        '
        'txtApplyDirectlyCurrent
        '
        Me.txtApplyDirectlyCurrent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtApplyDirectlyCurrent.Location = New System.Drawing.Point(136, 24)
        Me.txtApplyDirectlyCurrent.Name = "txtApplyDirectlyCurrent"
        Me.txtApplyDirectlyCurrent.ReadOnly = True
        Me.txtApplyDirectlyCurrent.Size = New System.Drawing.Size(432, 20)
        Me.txtApplyDirectlyCurrent.TabIndex = 4
        Me.txtApplyDirectlyCurrent.Text = ""
        '
        'fnbApplyDirectlyAnother
        '
        Me.fnbApplyDirectlyAnother.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbApplyDirectlyAnother.CheckFileExists = True
        Me.fnbApplyDirectlyAnother.FileName = ""
        Me.fnbApplyDirectlyAnother.FolderName = ""
        Me.fnbApplyDirectlyAnother.LabelText = ""
        Me.fnbApplyDirectlyAnother.Location = New System.Drawing.Point(136, 44)
        Me.fnbApplyDirectlyAnother.Name = "fnbApplyDirectlyAnother"
        Me.fnbApplyDirectlyAnother.OpenDialogFilter = "All Files (*.mdb)|*.mdb"
        Me.fnbApplyDirectlyAnother.OpenDialogTitle = "Select a Database File"
        Me.fnbApplyDirectlyAnother.Size = New System.Drawing.Size(520, 24)
        Me.fnbApplyDirectlyAnother.TabIndex = 3
        '
        'optApplyDirectlyAnother
        '
        Me.optApplyDirectlyAnother.Location = New System.Drawing.Point(24, 48)
        Me.optApplyDirectlyAnother.Name = "optApplyDirectlyAnother"
        Me.optApplyDirectlyAnother.Size = New System.Drawing.Size(120, 16)
        Me.optApplyDirectlyAnother.TabIndex = 2
        Me.optApplyDirectlyAnother.Text = "Another Database:"
        '
        'optApplyDirectlyCurrent
        '
        Me.optApplyDirectlyCurrent.Checked = True
        Me.optApplyDirectlyCurrent.Location = New System.Drawing.Point(24, 24)
        Me.optApplyDirectlyCurrent.Name = "optApplyDirectlyCurrent"
        Me.optApplyDirectlyCurrent.Size = New System.Drawing.Size(120, 16)
        Me.optApplyDirectlyCurrent.TabIndex = 1
        Me.optApplyDirectlyCurrent.TabStop = True
        Me.optApplyDirectlyCurrent.Text = "Current Database:"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(613, 352)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(528, 352)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'frmImportWizardSelectDatabases
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(696, 382)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 416)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 416)
        Me.Name = "frmImportWizardSelectDatabases"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Source and Destination Databases"
        Me.GroupBox1.ResumeLayout(False)
        Me.grpApplyToCopy.ResumeLayout(False)
        Me.grpApplyToCopySave.ResumeLayout(False)
        Me.grpApplyToCopyStart.ResumeLayout(False)
        Me.grpApplyDirectly.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
