<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaIpAddressMaskedEditControl
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'VeltaLiaIpAddressMaskedEditControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Me.txtOctet1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtOctet2 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtOctet3 = New System.Windows.Forms.TextBox
        Me.txtOctet4 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtOctet1
        '
        Me.txtOctet1.Location = New System.Drawing.Point(0, 0)
        Me.txtOctet1.MaxLength = 3
        Me.txtOctet1.Name = "txtOctet1"
        Me.txtOctet1.Size = New System.Drawing.Size(30, 20)
        Me.txtOctet1.TabIndex = 0
        Me.txtOctet1.Text = "0"
        Me.txtOctet1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(70, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "."
        '
        'txtOctet2
        '
        Me.txtOctet2.Location = New System.Drawing.Point(40, 0)
        Me.txtOctet2.MaxLength = 3
        Me.txtOctet2.Name = "txtOctet2"
        Me.txtOctet2.Size = New System.Drawing.Size(30, 20)
        Me.txtOctet2.TabIndex = 2
        Me.txtOctet2.Text = "0"
        Me.txtOctet2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(110, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(11, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "."
        '
        'txtOctet3
        '
        Me.txtOctet3.Location = New System.Drawing.Point(80, 0)
        Me.txtOctet3.MaxLength = 3
        Me.txtOctet3.Name = "txtOctet3"
        Me.txtOctet3.Size = New System.Drawing.Size(30, 20)
        Me.txtOctet3.TabIndex = 4
        Me.txtOctet3.Text = "0"
        Me.txtOctet3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtOctet4
        '
        Me.txtOctet4.Location = New System.Drawing.Point(120, 0)
        Me.txtOctet4.MaxLength = 3
        Me.txtOctet4.Name = "txtOctet4"
        Me.txtOctet4.Size = New System.Drawing.Size(30, 20)
        Me.txtOctet4.TabIndex = 6
        Me.txtOctet4.Text = "0"
        Me.txtOctet4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(30, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(11, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "."
        '
        'VeltaLiaIpAddressMaskedEditControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtOctet4)
        Me.Controls.Add(Me.txtOctet3)
        Me.Controls.Add(Me.txtOctet2)
        Me.Controls.Add(Me.txtOctet1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "VeltaLiaIpAddressMaskedEditControl"
        Me.Size = New System.Drawing.Size(151, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtOctet1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtOctet2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOctet3 As System.Windows.Forms.TextBox
    Friend WithEvents txtOctet4 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

#End Region

End Class
