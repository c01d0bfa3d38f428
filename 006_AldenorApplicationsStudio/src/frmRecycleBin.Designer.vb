<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecycleBin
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRecycleBin))
        Me.scDeletedFolders = New System.Windows.Forms.SplitContainer()
        Me.VeltaLiaBorderPanel1 = New Aldenor.Qt.VeltaLiaBorderPanel()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.lvRecycledItems = New Aldenor.Qt.UI.Application.VeltaLiaListView()
        Me.colName = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.pnlProperties = New Aldenor.Qt.UI.Application.VeltaLiaPanel()
        Me.tcProperties = New Aldenor.Qt.VeltaLiaTabControl()
        Me.tcDeletedItems = New System.Windows.Forms.TabControl()
        Me.tpDeletedFiles = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvDeletedFiles = New Aldenor.Qt.UI.Application.VeltaLiaListView()
        Me.colFilename = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colLocation = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colFilesize = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colLastModified = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colDateDeleted = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colDeletedBy = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.tpDeletedFolders = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.scDeletedFolders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scDeletedFolders.Panel1.SuspendLayout()
        Me.scDeletedFolders.Panel2.SuspendLayout()
        Me.scDeletedFolders.SuspendLayout()
        Me.VeltaLiaBorderPanel1.SuspendLayout()
        Me.pnlProperties.SuspendLayout()
        Me.tcDeletedItems.SuspendLayout()
        Me.tpDeletedFiles.SuspendLayout()
        Me.tpDeletedFolders.SuspendLayout()
        Me.SuspendLayout()
        '
        'scDeletedFolders
        '
        Me.scDeletedFolders.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scDeletedFolders.Location = New System.Drawing.Point(3, 24)
        Me.scDeletedFolders.Name = "scDeletedFolders"
        '
        'scDeletedFolders.Panel1
        '
        Me.scDeletedFolders.Panel1.Controls.Add(Me.VeltaLiaBorderPanel1)
        '
        'scDeletedFolders.Panel2
        '
        Me.scDeletedFolders.Panel2.Controls.Add(Me.pnlProperties)
        Me.scDeletedFolders.Size = New System.Drawing.Size(861, 422)
        Me.scDeletedFolders.SplitterDistance = 424
        Me.scDeletedFolders.TabIndex = 0
        '
        'VeltaLiaBorderPanel1
        '
        Me.VeltaLiaBorderPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.btnSelect)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.btnRefresh)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.btnDelete)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.lvRecycledItems)
        Me.VeltaLiaBorderPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VeltaLiaBorderPanel1.Location = New System.Drawing.Point(0, 0)
        Me.VeltaLiaBorderPanel1.Name = "VeltaLiaBorderPanel1"
        Me.VeltaLiaBorderPanel1.Size = New System.Drawing.Size(424, 422)
        Me.VeltaLiaBorderPanel1.TabIndex = 1
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Location = New System.Drawing.Point(3, 392)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(100, 23)
        Me.btnSelect.TabIndex = 3
        Me.btnSelect.Text = "Select All"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(215, 392)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(100, 23)
        Me.btnRefresh.TabIndex = 2
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(109, 392)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(100, 23)
        Me.btnDelete.TabIndex = 1
        Me.btnDelete.Text = "Delete Selected"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'lvRecycledItems
        '
        Me.lvRecycledItems.AlwaysShowSelection = False
        Me.lvRecycledItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvRecycledItems.ArrowDownName = ""
        Me.lvRecycledItems.ArrowUpName = ""
        Me.lvRecycledItems.CheckBoxes = True
        Me.lvRecycledItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName})
        Me.lvRecycledItems.ColumnSortingDisabled = False
        Me.lvRecycledItems.LastColumnClicked = -1
        Me.lvRecycledItems.Location = New System.Drawing.Point(0, 0)
        Me.lvRecycledItems.MultiSelect = False
        Me.lvRecycledItems.Name = "lvRecycledItems"
        Me.lvRecycledItems.Size = New System.Drawing.Size(424, 386)
        Me.lvRecycledItems.TabIndex = 0
        Me.lvRecycledItems.UseCompatibleStateImageBehavior = False
        Me.lvRecycledItems.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.ltDataTypeString
        Me.colName.Text = "Name"
        Me.colName.Width = 603
        '
        'pnlProperties
        '
        Me.pnlProperties.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.pnlProperties.Controls.Add(Me.tcProperties)
        Me.pnlProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProperties.IgnoreFocus = False
        Me.pnlProperties.ImageList = Nothing
        Me.pnlProperties.Location = New System.Drawing.Point(0, 0)
        Me.pnlProperties.Name = "pnlProperties"
        Me.pnlProperties.PanelSelectMode = Aldenor.Qt.UI.Application.VeltaLiaPanelSelectMode.AutoSelectChildControls
        Me.pnlProperties.SelectedBackColor = System.Drawing.Color.Blue
        Me.pnlProperties.SelectedForeColor = System.Drawing.Color.White
        Me.pnlProperties.ShowButton = True
        Me.pnlProperties.Size = New System.Drawing.Size(433, 422)
        Me.pnlProperties.TabIndex = 1
        Me.pnlProperties.Title = "Properties"
        Me.pnlProperties.UnselectedBackColor = System.Drawing.Color.Silver
        Me.pnlProperties.UnselectedForeColor = System.Drawing.Color.Black
        '
        'tcProperties
        '
        Me.tcProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcProperties.Location = New System.Drawing.Point(0, 16)
        Me.tcProperties.Name = "tcProperties"
        Me.tcProperties.SelectedIndex = 0
        Me.tcProperties.Size = New System.Drawing.Size(433, 405)
        Me.tcProperties.TabIndex = 0
        '
        'tcDeletedItems
        '
        Me.tcDeletedItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcDeletedItems.Controls.Add(Me.tpDeletedFiles)
        Me.tcDeletedItems.Controls.Add(Me.tpDeletedFolders)
        Me.tcDeletedItems.Location = New System.Drawing.Point(12, 12)
        Me.tcDeletedItems.Name = "tcDeletedItems"
        Me.tcDeletedItems.SelectedIndex = 0
        Me.tcDeletedItems.Size = New System.Drawing.Size(875, 475)
        Me.tcDeletedItems.TabIndex = 1
        '
        'tpDeletedFiles
        '
        Me.tpDeletedFiles.Controls.Add(Me.Label2)
        Me.tpDeletedFiles.Controls.Add(Me.lvDeletedFiles)
        Me.tpDeletedFiles.Location = New System.Drawing.Point(4, 22)
        Me.tpDeletedFiles.Name = "tpDeletedFiles"
        Me.tpDeletedFiles.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDeletedFiles.Size = New System.Drawing.Size(867, 449)
        Me.tpDeletedFiles.TabIndex = 0
        Me.tpDeletedFiles.Text = "Deleted Files"
        Me.tpDeletedFiles.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(351, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "For recently deleted files, please also check your Computer's Recycle Bin"
        '
        'lvDeletedFiles
        '
        Me.lvDeletedFiles.AlwaysShowSelection = False
        Me.lvDeletedFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvDeletedFiles.ArrowDownName = ""
        Me.lvDeletedFiles.ArrowUpName = ""
        Me.lvDeletedFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFilename, Me.colLocation, Me.colFilesize, Me.colLastModified, Me.colDateDeleted, Me.colDeletedBy})
        Me.lvDeletedFiles.ColumnSortingDisabled = False
        Me.lvDeletedFiles.LastColumnClicked = -1
        Me.lvDeletedFiles.Location = New System.Drawing.Point(3, 24)
        Me.lvDeletedFiles.Name = "lvDeletedFiles"
        Me.lvDeletedFiles.Size = New System.Drawing.Size(861, 423)
        Me.lvDeletedFiles.TabIndex = 0
        Me.lvDeletedFiles.UseCompatibleStateImageBehavior = False
        Me.lvDeletedFiles.View = System.Windows.Forms.View.Details
        '
        'colFilename
        '
        Me.colFilename.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.ltDataTypeString
        Me.colFilename.Text = "Name"
        Me.colFilename.Width = 120
        '
        'colLocation
        '
        Me.colLocation.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.ltDataTypeString
        Me.colLocation.Text = "Location"
        Me.colLocation.Width = 200
        '
        'colFilesize
        '
        Me.colFilesize.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.ltDataTypeInteger
        Me.colFilesize.Text = "Size"
        Me.colFilesize.Width = 120
        '
        'colLastModified
        '
        Me.colLastModified.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.ltDataTypeDate
        Me.colLastModified.Text = "Date Modified"
        Me.colLastModified.Width = 140
        '
        'colDateDeleted
        '
        Me.colDateDeleted.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.ltDataTypeDate
        Me.colDateDeleted.Text = "Date Deleted"
        Me.colDateDeleted.Width = 140
        '
        'colDeletedBy
        '
        Me.colDeletedBy.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.ltDataTypeString
        Me.colDeletedBy.Text = "Deleted By"
        Me.colDeletedBy.Width = 120
        '
        'tpDeletedFolders
        '
        Me.tpDeletedFolders.Controls.Add(Me.Label1)
        Me.tpDeletedFolders.Controls.Add(Me.scDeletedFolders)
        Me.tpDeletedFolders.Location = New System.Drawing.Point(4, 22)
        Me.tpDeletedFolders.Name = "tpDeletedFolders"
        Me.tpDeletedFolders.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDeletedFolders.Size = New System.Drawing.Size(867, 449)
        Me.tpDeletedFolders.TabIndex = 1
        Me.tpDeletedFolders.Text = "Deleted Folders"
        Me.tpDeletedFolders.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(406, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "To restore a delete folder or item, simply drag it back into the Project or Netwo" & _
    "rk Tree"
        '
        'frmRecycleBin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(899, 499)
        Me.Controls.Add(Me.tcDeletedItems)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRecycleBin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recycle Bin"
        Me.scDeletedFolders.Panel1.ResumeLayout(False)
        Me.scDeletedFolders.Panel2.ResumeLayout(False)
        CType(Me.scDeletedFolders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scDeletedFolders.ResumeLayout(False)
        Me.VeltaLiaBorderPanel1.ResumeLayout(False)
        Me.pnlProperties.ResumeLayout(False)
        Me.tcDeletedItems.ResumeLayout(False)
        Me.tpDeletedFiles.ResumeLayout(False)
        Me.tpDeletedFiles.PerformLayout()
        Me.tpDeletedFolders.ResumeLayout(False)
        Me.tpDeletedFolders.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents scDeletedFolders As System.Windows.Forms.SplitContainer
    Friend WithEvents lvRecycledItems As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents colName As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents tcProperties As Aldenor.Qt.VeltaLiaTabControl
    Friend WithEvents pnlProperties As Aldenor.Qt.UI.Application.VeltaLiaPanel
    Friend WithEvents VeltaLiaBorderPanel1 As Aldenor.Qt.VeltaLiaBorderPanel
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents tcDeletedItems As System.Windows.Forms.TabControl
    Friend WithEvents tpDeletedFiles As System.Windows.Forms.TabPage
    Friend WithEvents tpDeletedFolders As System.Windows.Forms.TabPage
    Friend WithEvents lvDeletedFiles As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents colFilename As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colLocation As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colFilesize As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colLastModified As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colDateDeleted As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents colDeletedBy As Aldenor.Windows.Forms.SwColumnHeader
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
End Class
