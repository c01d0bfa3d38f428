<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDsPartFindAny
    Inherits Aldenor.Applications.DesignerSuite.frmDsPartFind

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents txtKeywords As Aldenor.IO.LabeledTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtKeywords = New Aldenor.IO.LabeledTextBox
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFilters.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgParts
        '
        Me.dgParts.Location = New System.Drawing.Point(8, 64)
        Me.dgParts.Size = New System.Drawing.Size(704, 336)
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(8, 40)
        '
        'chkAutoRefresh
        '
        Me.chkAutoRefresh.Location = New System.Drawing.Point(8, 16)
        '
        'chkTopParts
        '
        Me.chkTopParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTopParts.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTopParts.Location = New System.Drawing.Point(392, 4)
        Me.chkTopParts.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkTestedParts
        '
        Me.chkTestedParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTestedParts.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTestedParts.Location = New System.Drawing.Point(552, 4)
        Me.chkTestedParts.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpFilters
        '
        Me.grpFilters.Location = New System.Drawing.Point(224, 416)
        Me.grpFilters.Size = New System.Drawing.Size(144, 72)
        Me.grpFilters.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(637, 408)
        Me.btnCancel.Text = "Close"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(552, 408)
        Me.btnOk.Visible = False
        '
        'btnResetFilters
        '
        Me.btnResetFilters.Location = New System.Drawing.Point(471, 408)
        '
        'txtKeywords
        '
        Me.txtKeywords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtKeywords.CaptionSpacing = 4
        Me.txtKeywords.LabelText = "Keywords:"
        Me.txtKeywords.Location = New System.Drawing.Point(240, 32)
        Me.txtKeywords.MaxLength = 32767
        Me.txtKeywords.Name = "txtKeywords"
        Me.txtKeywords.ReadOnly = False
        Me.txtKeywords.Size = New System.Drawing.Size(472, 24)
        Me.txtKeywords.TabIndex = 12
        Me.txtKeywords.TextboxGridWidth = 8
        '
        'frmDsPartFindAny
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(720, 438)
        Me.Controls.Add(Me.txtKeywords)
        Me.MinimumSize = New System.Drawing.Size(648, 472)
        Me.Name = "frmDsPartFindAny"
        Me.Controls.SetChildIndex(Me.btnResetFilters, 0)
        Me.Controls.SetChildIndex(Me.cbxPdfType, 0)
        Me.Controls.SetChildIndex(Me.txtKeywords, 0)
        Me.Controls.SetChildIndex(Me.dgParts, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.lblMatchCount, 0)
        Me.Controls.SetChildIndex(Me.chkTestedParts, 0)
        Me.Controls.SetChildIndex(Me.btnViewPdf, 0)
        Me.Controls.SetChildIndex(Me.chkTopParts, 0)
        Me.Controls.SetChildIndex(Me.grpFilters, 0)
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFilters.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
