Imports System.ComponentModel
Imports System.Windows.Forms

Partial Class frmDsPartFindSmartClone
    Inherits frmDsPartFind

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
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
        Me.chkTopParts.Location = New System.Drawing.Point(576, 8)
        Me.chkTopParts.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkTestedParts
        '
        Me.chkTestedParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTestedParts.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTestedParts.Location = New System.Drawing.Point(552, 32)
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
        Me.btnResetFilters.Location = New System.Drawing.Point(462, 408)
        '
        'frmDsPartFindSmartClone
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(720, 438)
        Me.Name = "frmDsPartFindSmartClone"
        Me.OkButtonVisible = True
        Me.Text = "Browse Parts and View PDFs"
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFilters.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
