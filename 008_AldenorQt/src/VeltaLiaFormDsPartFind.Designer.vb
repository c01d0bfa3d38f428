<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormDsPartFind
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.UctDsPartFindAny = New Aldenor.Qt.VeltaLiaUctDsPartFindAny
        Me.SuspendLayout()
        '
        'UctDsPartFindAny
        '
        Me.UctDsPartFindAny.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.UctDsPartFindAny.BrowsePartsOnly = False
        Me.UctDsPartFindAny.DataGridIncrementalSearchWrapper = Nothing
        Me.UctDsPartFindAny.DbPartProps = Nothing
        Me.UctDsPartFindAny.DbParts = Nothing
        Me.UctDsPartFindAny.DsGlobals = Nothing
        Me.UctDsPartFindAny.EnableOkButton = True
        Me.UctDsPartFindAny.FixedPropertyValues = Nothing
        Me.UctDsPartFindAny.Initializing = True
        Me.UctDsPartFindAny.Location = New System.Drawing.Point(12, 12)
        Me.UctDsPartFindAny.Name = "UctDsPartFindAny"
        Me.UctDsPartFindAny.OkButtonVisible = True
        Me.UctDsPartFindAny.ScheduleManagerForm = Nothing
        Me.UctDsPartFindAny.Shape = Nothing
        Me.UctDsPartFindAny.Size = New System.Drawing.Size(659, 388)
        Me.UctDsPartFindAny.TabIndex = 0
        '
        'VeltaLiaFormDsPartFind
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(683, 412)
        Me.Controls.Add(Me.UctDsPartFindAny)
        Me.Name = "VeltaLiaFormDsPartFind"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Browse Parts"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents UctDsPartFindAny As Aldenor.Qt.VeltaLiaUctDsPartFindAny
End Class
