Partial Class frmDsPartFindAccessory
    Inherits frmDsPartFind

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
        Me.dgParts.Size = New System.Drawing.Size(616, 336)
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
        Me.chkTopParts.Location = New System.Drawing.Point(488, 8)
        Me.chkTopParts.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkTestedParts
        '
        Me.chkTestedParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTestedParts.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTestedParts.Location = New System.Drawing.Point(464, 32)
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
        Me.btnCancel.Location = New System.Drawing.Point(549, 408)
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(464, 408)
        '
        'btnResetFilters
        '
        Me.btnResetFilters.Location = New System.Drawing.Point(374, 408)
        Me.btnResetFilters.Visible = False
        '
        'frmDsPartFindAccessory
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 438)
        Me.Name = "frmDsPartFindAccessory"
        Me.Text = "Select an Accessory"
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFilters.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
