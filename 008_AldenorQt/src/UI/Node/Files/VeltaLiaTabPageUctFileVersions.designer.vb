Option Strict Off
Option Explicit On

Namespace UI.Node.Files
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctFileVersions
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
        Me.components = New System.ComponentModel.Container
        Me.lvVersions = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.colVersionNumber = New System.Windows.Forms.ColumnHeader
        Me.colDate = New System.Windows.Forms.ColumnHeader
        Me.colUser = New System.Windows.Forms.ColumnHeader
        Me.colAction = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lvVersions
        '
        Me.lvVersions.AlwaysShowSelection = True
        Me.lvVersions.ArrowDownName = ""
        Me.lvVersions.ArrowUpName = ""
        Me.lvVersions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colVersionNumber, Me.colDate, Me.colUser, Me.colAction})
        Me.lvVersions.ColumnSortingDisabled = False
        Me.lvVersions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvVersions.LastColumnClicked = -1
        Me.lvVersions.Location = New System.Drawing.Point(0, 0)
        Me.lvVersions.Name = "lvVersions"
        Me.lvVersions.Size = New System.Drawing.Size(517, 403)
        Me.lvVersions.TabIndex = 0
        Me.lvVersions.UseCompatibleStateImageBehavior = False
        Me.lvVersions.View = System.Windows.Forms.View.Details
        '
        'colVersionNumber
        '
        Me.colVersionNumber.Text = "Version"
        '
        'colDate
        '
        Me.colDate.Text = "Date"
        Me.colDate.Width = 120
        '
        'colUser
        '
        Me.colUser.Text = "User"
        Me.colUser.Width = 102
        '
        'colAction
        '
        Me.colAction.Text = "Action"
        Me.colAction.Width = 187
        '
        'VeltaLiaTabPageUctFileVersions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lvVersions)
        Me.Name = "VeltaLiaTabPageUctFileVersions"
        Me.Size = New System.Drawing.Size(517, 403)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvVersions As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents colVersionNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAction As System.Windows.Forms.ColumnHeader

End Class
End Namespace
