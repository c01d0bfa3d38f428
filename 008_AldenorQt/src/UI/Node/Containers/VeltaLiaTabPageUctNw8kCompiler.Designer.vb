Namespace UI.Node.Containers

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctNw8kCompiler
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
      Me.btnOpenNw8kCompiler = New System.Windows.Forms.Button
      Me.Label1 = New System.Windows.Forms.Label
      Me.SuspendLayout()
      '
      'btnOpenNw8kCompiler
      '
      Me.btnOpenNw8kCompiler.Anchor = System.Windows.Forms.AnchorStyles.Top
      Me.btnOpenNw8kCompiler.Location = New System.Drawing.Point(78, 236)
      Me.btnOpenNw8kCompiler.Name = "btnOpenNw8kCompiler"
      Me.btnOpenNw8kCompiler.Size = New System.Drawing.Size(177, 23)
      Me.btnOpenNw8kCompiler.TabIndex = 3
      Me.btnOpenNw8kCompiler.Text = "Open Network 8000 Compiler"
      Me.btnOpenNw8kCompiler.UseVisualStyleBackColor = True
      '
      'Label1
      '
      Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.Label1.Location = New System.Drawing.Point(3, 18)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(326, 94)
      Me.Label1.TabIndex = 2
      Me.Label1.Text = "The Network 8000 Compiler Tools allows you to automatically convert GCM logic and " & _
          "Signal Screens to Niagara R2 UNC and Enterprise Server stations."
      Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
      '
      'VeltaLiaTabPageUctNw8kCompiler
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.Controls.Add(Me.btnOpenNw8kCompiler)
      Me.Controls.Add(Me.Label1)
      Me.Name = "VeltaLiaTabPageUctNw8kCompiler"
      Me.Size = New System.Drawing.Size(332, 398)
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents btnOpenNw8kCompiler As System.Windows.Forms.Button
   Friend WithEvents Label1 As System.Windows.Forms.Label

End Class

End Namespace
