Namespace Forms.Report
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaControlBlockWriteReportValue
    Inherits Aldenor.Controls.SwUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.uciblockvalue = New Aldenor.Qt.UI.Report.VeltaLiaControlBlockWriteReportValue()
        Me.SuspendLayout()
        '
        'uciblockvalue
        '
        Me.uciblockvalue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uciblockvalue.DataMode = Aldenor.Qt.Node.Report.VeltaLiaNReportBlock.DataModeTypes.BlockTable
        Me.uciblockvalue.Location = New System.Drawing.Point(0, -1)
        Me.uciblockvalue.Name = "uciblockvalue"
        Me.uciblockvalue.QtNReportblock = Nothing
        Me.uciblockvalue.Size = New System.Drawing.Size(165, 125)
        Me.uciblockvalue.TabIndex = 0
        Me.uciblockvalue.Tag = "USER_CONTROL"
        '
        'VeltaLiaControlBlockWriteReportValue
        '
        Me.Controls.Add(Me.uciblockvalue)
        Me.Name = "VeltaLiaControlBlockWriteReportValue"
        Me.Size = New System.Drawing.Size(165, 125)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents uciblockvalue As UI.Report.VeltaLiaControlBlockWriteReportValue

End Class
End Namespace
