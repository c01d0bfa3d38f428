Namespace UI.Node
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctFiles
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
        Me.spFileContainer = New System.Windows.Forms.SplitContainer
        Me.VeltaLiaBorderPanel1 = New Aldenor.Qt.VeltaLiaBorderPanel
        Me.lblTotalFileSize = New System.Windows.Forms.Label
        Me.lvFiles = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.colFileName = New Aldenor.Windows.Forms.SwColumnHeader
        Me.colSynchStatus = New Aldenor.Windows.Forms.SwColumnHeader
        Me.colFileLocation = New Aldenor.Windows.Forms.SwColumnHeader
        Me.colFileSize = New Aldenor.Windows.Forms.SwColumnHeader
        Me.colDateModified = New Aldenor.Windows.Forms.SwColumnHeader
        Me.colFileType = New Aldenor.Windows.Forms.SwColumnHeader
        Me.colDescription = New System.Windows.Forms.ColumnHeader
        Me.chkRecursive = New System.Windows.Forms.CheckBox
        Me.pnlFileProperties = New Aldenor.Qt.UI.Application.VeltaLiaPanel
        Me.tcProperties = New Aldenor.Qt.VeltaLiaTabControl
        Me.spFileContainer.Panel1.SuspendLayout()
        Me.spFileContainer.Panel2.SuspendLayout()
        Me.spFileContainer.SuspendLayout()
        Me.VeltaLiaBorderPanel1.SuspendLayout()
        Me.pnlFileProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'spFileContainer
        '
        Me.spFileContainer.BackColor = System.Drawing.Color.Transparent
        Me.spFileContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spFileContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spFileContainer.Location = New System.Drawing.Point(0, 0)
        Me.spFileContainer.Name = "spFileContainer"
        Me.spFileContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spFileContainer.Panel1
        '
        Me.spFileContainer.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.spFileContainer.Panel1.Controls.Add(Me.VeltaLiaBorderPanel1)
        '
        'spFileContainer.Panel2
        '
        Me.spFileContainer.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.spFileContainer.Panel2.Controls.Add(Me.pnlFileProperties)
        Me.spFileContainer.Panel2Collapsed = True
        Me.spFileContainer.Size = New System.Drawing.Size(503, 583)
        Me.spFileContainer.SplitterDistance = 387
        Me.spFileContainer.TabIndex = 0
        '
        'VeltaLiaBorderPanel1
        '
        Me.VeltaLiaBorderPanel1.BackColor = System.Drawing.Color.Transparent
        Me.VeltaLiaBorderPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.lblTotalFileSize)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.lvFiles)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.chkRecursive)
        Me.VeltaLiaBorderPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VeltaLiaBorderPanel1.Location = New System.Drawing.Point(0, 0)
        Me.VeltaLiaBorderPanel1.Name = "VeltaLiaBorderPanel1"
        Me.VeltaLiaBorderPanel1.Size = New System.Drawing.Size(503, 583)
        Me.VeltaLiaBorderPanel1.TabIndex = 2
        '
        'lblTotalFileSize
        '
        Me.lblTotalFileSize.AutoSize = True
        Me.lblTotalFileSize.Location = New System.Drawing.Point(3, 5)
        Me.lblTotalFileSize.Name = "lblTotalFileSize"
        Me.lblTotalFileSize.Size = New System.Drawing.Size(77, 13)
        Me.lblTotalFileSize.TabIndex = 2
        Me.lblTotalFileSize.Text = "lblTotalFileSize"
        '
        'lvFiles
        '
        Me.lvFiles.AllowDrop = True
        Me.lvFiles.AlwaysShowSelection = False
        Me.lvFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvFiles.ArrowDownName = ""
        Me.lvFiles.ArrowUpName = ""
        Me.lvFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFileName, Me.colSynchStatus, Me.colFileLocation, Me.colFileSize, Me.colDateModified, Me.colFileType, Me.colDescription})
        Me.lvFiles.ColumnSortingDisabled = False
        Me.lvFiles.FullRowSelect = True
        Me.lvFiles.LabelEdit = True
        Me.lvFiles.LastColumnClicked = -1
        Me.lvFiles.Location = New System.Drawing.Point(0, 24)
        Me.lvFiles.Name = "lvFiles"
        Me.lvFiles.Size = New System.Drawing.Size(503, 556)
        Me.lvFiles.TabIndex = 0
        Me.lvFiles.UseCompatibleStateImageBehavior = False
        Me.lvFiles.View = System.Windows.Forms.View.Details
        '
        'colFileName
        '
        Me.colFileName.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.StringType
        Me.colFileName.Text = "Name"
        Me.colFileName.Width = 143
        '
        'colSynchStatus
        '
        Me.colSynchStatus.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.StringType
        Me.colSynchStatus.Text = "Synch Status"
        Me.colSynchStatus.Width = 100
        '
        'colFileLocation
        '
        Me.colFileLocation.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.StringType
        Me.colFileLocation.Text = "Location"
        Me.colFileLocation.Width = 98
        '
        'colFileSize
        '
        Me.colFileSize.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.IntegerType
        Me.colFileSize.Text = "Size"
        Me.colFileSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colFileSize.Width = 59
        '
        'colDateModified
        '
        Me.colDateModified.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.DateTimeType
        Me.colDateModified.Text = "Date Modified"
        Me.colDateModified.Width = 125
        '
        'colFileType
        '
        Me.colFileType.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.StringType
        Me.colFileType.Text = "Type"
        Me.colFileType.Width = 61
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 100
        '
        'chkRecursive
        '
        Me.chkRecursive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRecursive.AutoSize = True
        Me.chkRecursive.Location = New System.Drawing.Point(323, 5)
        Me.chkRecursive.Name = "chkRecursive"
        Me.chkRecursive.Size = New System.Drawing.Size(177, 17)
        Me.chkRecursive.TabIndex = 1
        Me.chkRecursive.Text = "Also Show Files from Child Items"
        Me.chkRecursive.UseVisualStyleBackColor = True
        '
        'pnlFileProperties
        '
        Me.pnlFileProperties.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.pnlFileProperties.Controls.Add(Me.tcProperties)
        Me.pnlFileProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFileProperties.IgnoreFocus = False
        Me.pnlFileProperties.ImageList = Nothing
        Me.pnlFileProperties.Location = New System.Drawing.Point(0, 0)
        Me.pnlFileProperties.Name = "pnlFileProperties"
        Me.pnlFileProperties.PanelSelectMode = Aldenor.Qt.UI.Application.VeltaLiaPanelSelectMode.Unselected
        Me.pnlFileProperties.SelectedBackColor = System.Drawing.Color.Blue
        Me.pnlFileProperties.SelectedForeColor = System.Drawing.Color.White
        Me.pnlFileProperties.ShowButton = True
        Me.pnlFileProperties.Size = New System.Drawing.Size(150, 46)
        Me.pnlFileProperties.TabIndex = 0
        Me.pnlFileProperties.Title = "File Properties"
        Me.pnlFileProperties.UnselectedBackColor = System.Drawing.Color.Silver
        Me.pnlFileProperties.UnselectedForeColor = System.Drawing.Color.Black
        '
        'tcProperties
        '
        Me.tcProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcProperties.Location = New System.Drawing.Point(0, 16)
        Me.tcProperties.Name = "tcProperties"
        Me.tcProperties.SelectedIndex = 0
        Me.tcProperties.Size = New System.Drawing.Size(150, 30)
        Me.tcProperties.TabIndex = 1
        '
        'VeltaLiaTabPageUctFiles
        '
        Me.Controls.Add(Me.spFileContainer)
        Me.Name = "VeltaLiaTabPageUctFiles"
        Me.Size = New System.Drawing.Size(503, 583)
        Me.spFileContainer.Panel1.ResumeLayout(False)
        Me.spFileContainer.Panel2.ResumeLayout(False)
        Me.spFileContainer.ResumeLayout(False)
        Me.VeltaLiaBorderPanel1.ResumeLayout(False)
        Me.VeltaLiaBorderPanel1.PerformLayout()
        Me.pnlFileProperties.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlFileProperties As Aldenor.Qt.UI.Application.VeltaLiaPanel
    Friend WithEvents lvFiles As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents tcProperties As VeltaLiaTabControl
    Friend WithEvents spFileContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents colFileName As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colFileSize As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colDateModified As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colFileType As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents chkRecursive As System.Windows.Forms.CheckBox
    Friend WithEvents colFileLocation As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents VeltaLiaBorderPanel1 As VeltaLiaBorderPanel
    Friend WithEvents lblTotalFileSize As System.Windows.Forms.Label
    Friend WithEvents colSynchStatus As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader

End Class
End Namespace
