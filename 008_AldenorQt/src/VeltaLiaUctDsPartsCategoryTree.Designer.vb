<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated( )> _
Partial Class VeltaLiaUctDsPartsCategoryTree
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode( )> _
    Protected Overrides Sub Dispose( ByVal disposing As Boolean )
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose( )
            End If
        Finally
            MyBase.Dispose( disposing )
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough( )> _
    Private Sub InitializeComponent( )
        Me.tvCategories = New System.Windows.Forms.TreeView
        Me.SuspendLayout( )
        '
        'tvCategories
        '
        Me.tvCategories.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvCategories.Location = New System.Drawing.Point(0, 0)
        Me.tvCategories.Name = "tvCategories"
        Me.tvCategories.Size = New System.Drawing.Size(150, 150)
        Me.tvCategories.TabIndex = 0
        '
        'VeltaLiaUctDsPartsCategoryTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tvCategories)
        Me.Name = "VeltaLiaUctDsPartsCategoryTree"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvCategories As System.Windows.Forms.TreeView

End Class
