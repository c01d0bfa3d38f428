<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQLibPropertyValueList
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
    Friend WithEvents lvPropertyValues As System.Windows.Forms.ListView
    Friend WithEvents colPropertyValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPropertyDisplayText As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDummy As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvPropertyValues = New System.Windows.Forms.ListView
        Me.colPropertyValue = New System.Windows.Forms.ColumnHeader
        Me.colPropertyDisplayText = New System.Windows.Forms.ColumnHeader
        Me.colDummy = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lvPropertyValues
        '
        Me.lvPropertyValues.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvPropertyValues.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDummy, Me.colPropertyValue, Me.colPropertyDisplayText})
        Me.lvPropertyValues.Location = New System.Drawing.Point(12, 12)
        Me.lvPropertyValues.MultiSelect = False
        Me.lvPropertyValues.Name = "lvPropertyValues"
        Me.lvPropertyValues.Size = New System.Drawing.Size(314, 259)
        Me.lvPropertyValues.TabIndex = 0
        Me.lvPropertyValues.UseCompatibleStateImageBehavior = False
        Me.lvPropertyValues.View = System.Windows.Forms.View.Details
        '
        'colPropertyValue
        '
        Me.colPropertyValue.DisplayIndex = 0
        Me.colPropertyValue.Text = "Integer Value"
        Me.colPropertyValue.Width = 100
        '
        'colPropertyDisplayText
        '
        Me.colPropertyDisplayText.DisplayIndex = 1
        Me.colPropertyDisplayText.Text = "Text Value"
        Me.colPropertyDisplayText.Width = 200
        '
        'colDummy
        '
        Me.colDummy.DisplayIndex = 2
        Me.colDummy.Text = ""
        Me.colDummy.Width = 0
        '
        'frmQLibPropertyValueList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 283)
        Me.Controls.Add(Me.lvPropertyValues)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(340, 216)
        Me.Name = "frmQLibPropertyValueList"
        Me.Text = "Property Values"
        Me.ResumeLayout(False)

    End Sub
End Class
