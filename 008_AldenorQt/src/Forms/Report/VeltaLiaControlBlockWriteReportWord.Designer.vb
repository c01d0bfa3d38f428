Namespace Forms.Report
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaControlBlockWriteReportWord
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
        Me.uciblockword = New Aldenor.Qt.UI.Report.VeltaLiaControlBlockWriteReportWord()
        Me.SuspendLayout()
        '
        'uciblockword
        '
        Me.uciblockword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uciblockword.Blocktype = ""
        Me.uciblockword.DataMode = Aldenor.Qt.Node.Report.VeltaLiaNReportBlock.DataModeTypes.BlockTable
        Me.uciblockword.DocumentPath = ""
        Me.uciblockword.DocumentType = Aldenor.Qt.UI.Report.VeltaLiaControlBlockWriteReportWord.DocumentTypes.Excel
        Me.uciblockword.Location = New System.Drawing.Point(0, -1)
        Me.uciblockword.Name = "uciblockword"
        Me.uciblockword.QtNReportblock = Nothing
        Me.uciblockword.Size = New System.Drawing.Size(165, 125)
        Me.uciblockword.TabIndex = 0
        Me.uciblockword.Tag = "USER_CONTROL"
        '
        'VeltaLiaControlBlockWriteReportWord
        '
        Me.Controls.Add(Me.uciblockword)
        Me.Name = "VeltaLiaControlBlockWriteReportWord"
        Me.Size = New System.Drawing.Size(165, 125)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents uciblockword As UI.Report.VeltaLiaControlBlockWriteReportWord

End Class
End Namespace
