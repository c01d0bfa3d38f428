<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLibrarySystemSelect
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents fnbLibraryPath As Aldenor.IO.FolderNameBrowser
    Friend WithEvents lvSystems As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rtfFileProperties As System.Windows.Forms.RichTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents colFileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colCategory As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnInsertSystem As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents SystemProperties As Aldenor.Applications.DesignerSuite.uctDsSystemProperties
    Friend WithEvents btnEditProperties As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <Global.System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SystemProperties = New Aldenor.Applications.DesignerSuite.uctDsSystemProperties
        Me.fnbLibraryPath = New Aldenor.IO.FolderNameBrowser
        Me.lvSystems = New System.Windows.Forms.ListView
        Me.colFileName = New System.Windows.Forms.ColumnHeader
        Me.colCategory = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.rtfFileProperties = New System.Windows.Forms.RichTextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnInsertSystem = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnEditProperties = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'SystemProperties
        '
        Me.SystemProperties.DsGlobals = Nothing
        Me.SystemProperties.Initialized = False
        Me.SystemProperties.Location = New System.Drawing.Point(0, 32)
        Me.SystemProperties.Name = "SystemProperties"
        Me.SystemProperties.PropertyCodeString = ""
        Me.SystemProperties.Size = New System.Drawing.Size(560, 272)
        Me.SystemProperties.TabIndex = 5
        '
        'fnbLibraryPath
        '
        Me.fnbLibraryPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbLibraryPath.DefaultRootFolderName = ""
        Me.fnbLibraryPath.FolderName = ""
        Me.fnbLibraryPath.LabelText = "Library Path:"
        Me.fnbLibraryPath.Location = New System.Drawing.Point(0, 8)
        Me.fnbLibraryPath.Name = "fnbLibraryPath"
        Me.fnbLibraryPath.OpenDialogTitle = "Select the System Library Folder"
        Me.fnbLibraryPath.Size = New System.Drawing.Size(550, 24)
        Me.fnbLibraryPath.TabIndex = 0
        '
        'lvSystems
        '
        Me.lvSystems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvSystems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFileName, Me.colCategory})
        Me.lvSystems.FullRowSelect = True
        Me.lvSystems.GridLines = True
        Me.lvSystems.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvSystems.HideSelection = False
        Me.lvSystems.Location = New System.Drawing.Point(8, 328)
        Me.lvSystems.MultiSelect = False
        Me.lvSystems.Name = "lvSystems"
        Me.lvSystems.Size = New System.Drawing.Size(312, 200)
        Me.lvSystems.TabIndex = 3
        Me.lvSystems.View = System.Windows.Forms.View.Details
        '
        'colFileName
        '
        Me.colFileName.Text = "File Name"
        Me.colFileName.Width = 176
        '
        'colCategory
        '
        Me.colCategory.Text = "Category"
        Me.colCategory.Width = 123
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 304)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Matching Systems:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rtfFileProperties
        '
        Me.rtfFileProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtfFileProperties.Location = New System.Drawing.Point(328, 328)
        Me.rtfFileProperties.Name = "rtfFileProperties"
        Me.rtfFileProperties.ReadOnly = True
        Me.rtfFileProperties.Size = New System.Drawing.Size(344, 168)
        Me.rtfFileProperties.TabIndex = 7
        Me.rtfFileProperties.TabStop = False
        Me.rtfFileProperties.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(328, 304)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "System Properties:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnInsertSystem
        '
        Me.btnInsertSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInsertSystem.Enabled = False
        Me.btnInsertSystem.Location = New System.Drawing.Point(574, 8)
        Me.btnInsertSystem.Name = "btnInsertSystem"
        Me.btnInsertSystem.Size = New System.Drawing.Size(96, 23)
        Me.btnInsertSystem.TabIndex = 0
        Me.btnInsertSystem.Text = "Insert System"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(574, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnEditProperties
        '
        Me.btnEditProperties.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditProperties.Enabled = False
        Me.btnEditProperties.Location = New System.Drawing.Point(576, 504)
        Me.btnEditProperties.Name = "btnEditProperties"
        Me.btnEditProperties.Size = New System.Drawing.Size(96, 24)
        Me.btnEditProperties.TabIndex = 8
        Me.btnEditProperties.Text = "Edit Properties..."
        '
        'frmLibrarySystemSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(680, 536)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnEditProperties)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInsertSystem)
        Me.Controls.Add(Me.rtfFileProperties)
        Me.Controls.Add(Me.lvSystems)
        Me.Controls.Add(Me.fnbLibraryPath)
        Me.Controls.Add(Me.SystemProperties)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.MinimumSize = New System.Drawing.Size(688, 544)
        Me.Name = "frmLibrarySystemSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select a System from the Library"
        Me.ResumeLayout(False)

    End Sub

End Class
