Namespace Forms.Report
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaControlBlockWriteReportTable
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
        Me.uciblocktable = New Aldenor.Qt.UI.Report.VeltaLiaControlBlockWriteReportTable()
        Me.SuspendLayout()
        '
        'uciblocktable
        '
        Me.uciblocktable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uciblocktable.Blocktype = ""
        Me.uciblocktable.DataMode = Aldenor.Qt.Node.Report.VeltaLiaNReportBlock.DataModeTypes.BlockTable
        Me.uciblocktable.DocumentPath = ""
        Me.uciblocktable.DocumentType = Aldenor.Qt.UI.Report.VeltaLiaControlBlockWriteReportTable.DocumentTypes.Excel
        Me.uciblocktable.Location = New System.Drawing.Point(0, -1)
        Me.uciblocktable.Name = "uciblocktable"
        Me.uciblocktable.QtNReportblock = Nothing
        Me.uciblocktable.Size = New System.Drawing.Size(165, 125)
        Me.uciblocktable.TabIndex = 0
        Me.uciblocktable.Tag = "USER_CONTROL"
        Me.uciblocktable.TableRangeOption = Aldenor.Qt.Node.Report.VeltaLiaNReportBlockTable.RangeOption.VisibleEntries
        '
        'VeltaLiaControlBlockWriteReportTable
        '
        Me.Controls.Add(Me.uciblocktable)
        Me.Name = "VeltaLiaControlBlockWriteReportTable"
        Me.Size = New System.Drawing.Size(165, 125)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents uciblocktable As UI.Report.VeltaLiaControlBlockWriteReportTable

End Class
End Namespace
