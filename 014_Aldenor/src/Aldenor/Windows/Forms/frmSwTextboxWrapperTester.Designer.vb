Namespace Aldenor.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSwTextboxWrapperTester
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtTest1 As System.Windows.Forms.TextBox
    Friend WithEvents txtDummy1 As System.Windows.Forms.TextBox
    Friend WithEvents txtDummy2 As System.Windows.Forms.TextBox
    Friend WithEvents btnClearValidation As System.Windows.Forms.Button
    Friend WithEvents lbxValidationType As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtTest1 = New System.Windows.Forms.TextBox()
        Me.txtDummy1 = New System.Windows.Forms.TextBox()
        Me.txtDummy2 = New System.Windows.Forms.TextBox()
        Me.btnClearValidation = New System.Windows.Forms.Button()
        Me.lbxValidationType = New System.Windows.Forms.ListBox()
        Me.btnSetValidation = New System.Windows.Forms.Button()
        Me.txtMinValue = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMaxValue = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMaxLength = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtTest1
        '
        Me.txtTest1.Location = New System.Drawing.Point(56, 56)
        Me.txtTest1.Name = "txtTest1"
        Me.txtTest1.Size = New System.Drawing.Size(248, 20)
        Me.txtTest1.TabIndex = 0
        Me.txtTest1.Text = ""
        '
        'txtDummy1
        '
        Me.txtDummy1.Location = New System.Drawing.Point(40, 200)
        Me.txtDummy1.Name = "txtDummy1"
        Me.txtDummy1.TabIndex = 1
        Me.txtDummy1.Text = "Dummy 1"
        '
        'txtDummy2
        '
        Me.txtDummy2.Location = New System.Drawing.Point(40, 224)
        Me.txtDummy2.Name = "txtDummy2"
        Me.txtDummy2.TabIndex = 2
        Me.txtDummy2.Text = "Dummy 2"
        '
        'btnClearValidation
        '
        Me.btnClearValidation.Location = New System.Drawing.Point(384, 24)
        Me.btnClearValidation.Name = "btnClearValidation"
        Me.btnClearValidation.Size = New System.Drawing.Size(112, 23)
        Me.btnClearValidation.TabIndex = 3
        Me.btnClearValidation.Text = "Clear Validation"
        '
        'lbxValidationType
        '
        Me.lbxValidationType.Items.AddRange(New Object() {"ValidateInteger", "ValidateReal", "ValidatePositiveInteger", "ValidatePositiveReal", "ValidateIdentifierCharsOnly", "ValidateIntegerRange" & vbTab})
        Me.lbxValidationType.Location = New System.Drawing.Point(384, 56)
        Me.lbxValidationType.Name = "lbxValidationType"
        Me.lbxValidationType.Size = New System.Drawing.Size(144, 134)
        Me.lbxValidationType.TabIndex = 4
        '
        'btnSetValidation
        '
        Me.btnSetValidation.Location = New System.Drawing.Point(384, 200)
        Me.btnSetValidation.Name = "btnSetValidation"
        Me.btnSetValidation.Size = New System.Drawing.Size(112, 23)
        Me.btnSetValidation.TabIndex = 5
        Me.btnSetValidation.Text = "Set Validation"
        '
        'txtMinValue
        '
        Me.txtMinValue.Location = New System.Drawing.Point(456, 240)
        Me.txtMinValue.Name = "txtMinValue"
        Me.txtMinValue.Size = New System.Drawing.Size(72, 20)
        Me.txtMinValue.TabIndex = 6
        Me.txtMinValue.Text = "0"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(352, 242)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Minimum Value:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(352, 264)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Maximum Value:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMaxValue
        '
        Me.txtMaxValue.Location = New System.Drawing.Point(456, 264)
        Me.txtMaxValue.Name = "txtMaxValue"
        Me.txtMaxValue.Size = New System.Drawing.Size(72, 20)
        Me.txtMaxValue.TabIndex = 8
        Me.txtMaxValue.Text = "0"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(352, 288)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Max Length:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMaxLength
        '
        Me.txtMaxLength.Location = New System.Drawing.Point(456, 288)
        Me.txtMaxLength.Name = "txtMaxLength"
        Me.txtMaxLength.Size = New System.Drawing.Size(72, 20)
        Me.txtMaxLength.TabIndex = 10
        Me.txtMaxLength.Text = "-1"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(56, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(192, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Enter Text to Validate:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmSwTextboxWrapperTester
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(592, 326)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtMaxLength)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMaxValue)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtMinValue)
        Me.Controls.Add(Me.btnSetValidation)
        Me.Controls.Add(Me.lbxValidationType)
        Me.Controls.Add(Me.btnClearValidation)
        Me.Controls.Add(Me.txtDummy2)
        Me.Controls.Add(Me.txtDummy1)
        Me.Controls.Add(Me.txtTest1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSwTextboxWrapperTester"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tests for SwTextboxWrapper"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSetValidation As System.Windows.Forms.Button
    Friend WithEvents txtMinValue As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMaxValue As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMaxLength As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
End Namespace
