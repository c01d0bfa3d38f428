<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportSets
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents panMain As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents panButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents panRight As System.Windows.Forms.Panel
    Friend WithEvents sbCenter As System.Windows.Forms.Splitter
    Friend WithEvents panReports As System.Windows.Forms.Panel
    Friend WithEvents sbLeft As System.Windows.Forms.Splitter
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbxReports As System.Windows.Forms.ListBox
    Friend WithEvents btnReportAdd As System.Windows.Forms.Button
    Friend WithEvents btnReportRemove As System.Windows.Forms.Button
    Friend WithEvents btnReportUp As System.Windows.Forms.Button
    Friend WithEvents btnReportDown As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnAddTableFromTree As System.Windows.Forms.Button
    Friend WithEvents btnWpcFilenameBrowse As System.Windows.Forms.Button
    Friend WithEvents txtWpcFilename As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtReportTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtLogHeading As System.Windows.Forms.TextBox
    Friend WithEvents btnLogDown As System.Windows.Forms.Button
    Friend WithEvents btnLogUp As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnLogRemove As System.Windows.Forms.Button
    Friend WithEvents panTables As System.Windows.Forms.Panel
    Friend WithEvents lbxTables As System.Windows.Forms.ListBox
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents optHeadingFromNodeDescription As System.Windows.Forms.RadioButton
    Friend WithEvents optHeadingFromNodeName As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnUpdateLogHeadingsFromDescriptions As System.Windows.Forms.Button
    Friend WithEvents txtTableNameFromTree As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.panMain = New System.Windows.Forms.Panel()
        Me.panTables = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtLogHeading = New System.Windows.Forms.TextBox()
        Me.btnLogDown = New System.Windows.Forms.Button()
        Me.btnLogUp = New System.Windows.Forms.Button()
        Me.btnLogRemove = New System.Windows.Forms.Button()
        Me.lbxTables = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.sbLeft = New System.Windows.Forms.Splitter()
        Me.panReports = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtReportTitle = New System.Windows.Forms.TextBox()
        Me.btnReportDown = New System.Windows.Forms.Button()
        Me.btnReportUp = New System.Windows.Forms.Button()
        Me.btnReportRemove = New System.Windows.Forms.Button()
        Me.btnReportAdd = New System.Windows.Forms.Button()
        Me.lbxReports = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.sbCenter = New System.Windows.Forms.Splitter()
        Me.panRight = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtWpcFilename = New System.Windows.Forms.TextBox()
        Me.btnWpcFilenameBrowse = New System.Windows.Forms.Button()
        Me.btnAddTableFromTree = New System.Windows.Forms.Button()
        Me.txtTableNameFromTree = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tv = New System.Windows.Forms.TreeView()
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.panButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.optHeadingFromNodeName = New System.Windows.Forms.RadioButton()
        Me.optHeadingFromNodeDescription = New System.Windows.Forms.RadioButton()
        Me.btnUpdateLogHeadingsFromDescriptions = New System.Windows.Forms.Button()
        Me.panMain.SuspendLayout()
        Me.panTables.SuspendLayout()
        Me.panReports.SuspendLayout()
        Me.panRight.SuspendLayout()
        Me.panButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'panMain
        '
        Me.panMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.panMain.Controls.Add(Me.panTables)
        Me.panMain.Controls.Add(Me.sbLeft)
        Me.panMain.Controls.Add(Me.panReports)
        Me.panMain.Controls.Add(Me.sbCenter)
        Me.panMain.Controls.Add(Me.panRight)
        Me.panMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panMain.Location = New System.Drawing.Point(0, 0)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(750, 442)
        Me.panMain.TabIndex = 0
        '
        'panTables
        '
        Me.panTables.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panTables.Controls.Add(Me.btnUpdateLogHeadingsFromDescriptions)
        Me.panTables.Controls.Add(Me.Label5)
        Me.panTables.Controls.Add(Me.txtLogHeading)
        Me.panTables.Controls.Add(Me.btnLogDown)
        Me.panTables.Controls.Add(Me.btnLogUp)
        Me.panTables.Controls.Add(Me.btnLogRemove)
        Me.panTables.Controls.Add(Me.lbxTables)
        Me.panTables.Controls.Add(Me.Label6)
        Me.panTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panTables.Location = New System.Drawing.Point(0, 158)
        Me.panTables.Name = "panTables"
        Me.panTables.Size = New System.Drawing.Size(418, 284)
        Me.panTables.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(104, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Heading:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLogHeading
        '
        Me.txtLogHeading.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLogHeading.Location = New System.Drawing.Point(160, 8)
        Me.txtLogHeading.Name = "txtLogHeading"
        Me.txtLogHeading.Size = New System.Drawing.Size(248, 20)
        Me.txtLogHeading.TabIndex = 19
        '
        'btnLogDown
        '
        Me.btnLogDown.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnLogDown.Font = New System.Drawing.Font("Wingdings", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnLogDown.Location = New System.Drawing.Point(392, 121)
        Me.btnLogDown.Name = "btnLogDown"
        Me.btnLogDown.Size = New System.Drawing.Size(16, 32)
        Me.btnLogDown.TabIndex = 17
        Me.btnLogDown.Text = "v"
        '
        'btnLogUp
        '
        Me.btnLogUp.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnLogUp.Font = New System.Drawing.Font("Wingdings", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnLogUp.Location = New System.Drawing.Point(392, 81)
        Me.btnLogUp.Name = "btnLogUp"
        Me.btnLogUp.Size = New System.Drawing.Size(16, 32)
        Me.btnLogUp.TabIndex = 16
        Me.btnLogUp.Text = "^"
        '
        'btnLogRemove
        '
        Me.btnLogRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLogRemove.Location = New System.Drawing.Point(320, 220)
        Me.btnLogRemove.Name = "btnLogRemove"
        Me.btnLogRemove.Size = New System.Drawing.Size(64, 20)
        Me.btnLogRemove.TabIndex = 15
        Me.btnLogRemove.Text = "Remove"
        '
        'lbxTables
        '
        Me.lbxTables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxTables.Location = New System.Drawing.Point(8, 32)
        Me.lbxTables.Name = "lbxTables"
        Me.lbxTables.Size = New System.Drawing.Size(376, 173)
        Me.lbxTables.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Logs/Tables"
        '
        'sbLeft
        '
        Me.sbLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.sbLeft.Dock = System.Windows.Forms.DockStyle.Top
        Me.sbLeft.Location = New System.Drawing.Point(0, 152)
        Me.sbLeft.MinExtra = 250
        Me.sbLeft.MinSize = 152
        Me.sbLeft.Name = "sbLeft"
        Me.sbLeft.Size = New System.Drawing.Size(418, 6)
        Me.sbLeft.TabIndex = 3
        Me.sbLeft.TabStop = False
        '
        'panReports
        '
        Me.panReports.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panReports.Controls.Add(Me.Label2)
        Me.panReports.Controls.Add(Me.txtReportTitle)
        Me.panReports.Controls.Add(Me.btnReportDown)
        Me.panReports.Controls.Add(Me.btnReportUp)
        Me.panReports.Controls.Add(Me.btnReportRemove)
        Me.panReports.Controls.Add(Me.btnReportAdd)
        Me.panReports.Controls.Add(Me.lbxReports)
        Me.panReports.Controls.Add(Me.Label3)
        Me.panReports.Dock = System.Windows.Forms.DockStyle.Top
        Me.panReports.Location = New System.Drawing.Point(0, 0)
        Me.panReports.Name = "panReports"
        Me.panReports.Size = New System.Drawing.Size(418, 152)
        Me.panReports.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(104, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Title:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtReportTitle
        '
        Me.txtReportTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReportTitle.Location = New System.Drawing.Point(160, 8)
        Me.txtReportTitle.Name = "txtReportTitle"
        Me.txtReportTitle.Size = New System.Drawing.Size(248, 20)
        Me.txtReportTitle.TabIndex = 11
        '
        'btnReportDown
        '
        Me.btnReportDown.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnReportDown.Font = New System.Drawing.Font("Wingdings", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnReportDown.Location = New System.Drawing.Point(392, 76)
        Me.btnReportDown.Name = "btnReportDown"
        Me.btnReportDown.Size = New System.Drawing.Size(16, 32)
        Me.btnReportDown.TabIndex = 5
        Me.btnReportDown.Text = "v"
        '
        'btnReportUp
        '
        Me.btnReportUp.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnReportUp.Font = New System.Drawing.Font("Wingdings", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnReportUp.Location = New System.Drawing.Point(392, 36)
        Me.btnReportUp.Name = "btnReportUp"
        Me.btnReportUp.Size = New System.Drawing.Size(16, 32)
        Me.btnReportUp.TabIndex = 4
        Me.btnReportUp.Text = "^"
        '
        'btnReportRemove
        '
        Me.btnReportRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReportRemove.Location = New System.Drawing.Point(320, 128)
        Me.btnReportRemove.Name = "btnReportRemove"
        Me.btnReportRemove.Size = New System.Drawing.Size(64, 20)
        Me.btnReportRemove.TabIndex = 3
        Me.btnReportRemove.Text = "Remove"
        '
        'btnReportAdd
        '
        Me.btnReportAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReportAdd.Location = New System.Drawing.Point(8, 128)
        Me.btnReportAdd.Name = "btnReportAdd"
        Me.btnReportAdd.Size = New System.Drawing.Size(64, 20)
        Me.btnReportAdd.TabIndex = 2
        Me.btnReportAdd.Text = "Add..."
        '
        'lbxReports
        '
        Me.lbxReports.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxReports.Location = New System.Drawing.Point(8, 32)
        Me.lbxReports.Name = "lbxReports"
        Me.lbxReports.Size = New System.Drawing.Size(376, 82)
        Me.lbxReports.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Reports"
        '
        'sbCenter
        '
        Me.sbCenter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.sbCenter.Dock = System.Windows.Forms.DockStyle.Right
        Me.sbCenter.Location = New System.Drawing.Point(418, 0)
        Me.sbCenter.MinExtra = 294
        Me.sbCenter.MinSize = 256
        Me.sbCenter.Name = "sbCenter"
        Me.sbCenter.Size = New System.Drawing.Size(6, 442)
        Me.sbCenter.TabIndex = 1
        Me.sbCenter.TabStop = False
        '
        'panRight
        '
        Me.panRight.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.panRight.Controls.Add(Me.optHeadingFromNodeDescription)
        Me.panRight.Controls.Add(Me.optHeadingFromNodeName)
        Me.panRight.Controls.Add(Me.Label7)
        Me.panRight.Controls.Add(Me.Label1)
        Me.panRight.Controls.Add(Me.txtWpcFilename)
        Me.panRight.Controls.Add(Me.btnWpcFilenameBrowse)
        Me.panRight.Controls.Add(Me.btnAddTableFromTree)
        Me.panRight.Controls.Add(Me.txtTableNameFromTree)
        Me.panRight.Controls.Add(Me.Label4)
        Me.panRight.Controls.Add(Me.tv)
        Me.panRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.panRight.Location = New System.Drawing.Point(424, 0)
        Me.panRight.Name = "panRight"
        Me.panRight.Size = New System.Drawing.Size(326, 442)
        Me.panRight.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "WPC File:"
        '
        'txtWpcFilename
        '
        Me.txtWpcFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWpcFilename.Location = New System.Drawing.Point(64, 8)
        Me.txtWpcFilename.Name = "txtWpcFilename"
        Me.txtWpcFilename.ReadOnly = True
        Me.txtWpcFilename.Size = New System.Drawing.Size(174, 20)
        Me.txtWpcFilename.TabIndex = 9
        '
        'btnWpcFilenameBrowse
        '
        Me.btnWpcFilenameBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnWpcFilenameBrowse.Location = New System.Drawing.Point(246, 8)
        Me.btnWpcFilenameBrowse.Name = "btnWpcFilenameBrowse"
        Me.btnWpcFilenameBrowse.Size = New System.Drawing.Size(72, 20)
        Me.btnWpcFilenameBrowse.TabIndex = 10
        Me.btnWpcFilenameBrowse.Text = "Browse..."
        '
        'btnAddTableFromTree
        '
        Me.btnAddTableFromTree.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnAddTableFromTree.Font = New System.Drawing.Font("Wingdings", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnAddTableFromTree.Location = New System.Drawing.Point(8, 174)
        Me.btnAddTableFromTree.Name = "btnAddTableFromTree"
        Me.btnAddTableFromTree.Size = New System.Drawing.Size(24, 24)
        Me.btnAddTableFromTree.TabIndex = 4
        Me.btnAddTableFromTree.Text = "<"
        '
        'txtTableNameFromTree
        '
        Me.txtTableNameFromTree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTableNameFromTree.Location = New System.Drawing.Point(80, 355)
        Me.txtTableNameFromTree.Name = "txtTableNameFromTree"
        Me.txtTableNameFromTree.ReadOnly = True
        Me.txtTableNameFromTree.Size = New System.Drawing.Size(238, 20)
        Me.txtTableNameFromTree.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(8, 357)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Table Name:"
        '
        'tv
        '
        Me.tv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tv.ImageIndex = 0
        Me.tv.ImageList = Me.imgList
        Me.tv.Location = New System.Drawing.Point(40, 40)
        Me.tv.Name = "tv"
        Me.tv.SelectedImageIndex = 0
        Me.tv.Size = New System.Drawing.Size(278, 309)
        Me.tv.TabIndex = 0
        '
        'imgList
        '
        Me.imgList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(750, 3)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'panButtons
        '
        Me.panButtons.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panButtons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panButtons.Controls.Add(Me.btnCancel)
        Me.panButtons.Controls.Add(Me.btnOK)
        Me.panButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panButtons.Location = New System.Drawing.Point(0, 404)
        Me.panButtons.Name = "panButtons"
        Me.panButtons.Size = New System.Drawing.Size(750, 38)
        Me.panButtons.TabIndex = 4
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(666, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(586, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(8, 382)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(107, 16)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Copy Heading from:"
        '
        'optHeadingFromNodeName
        '
        Me.optHeadingFromNodeName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optHeadingFromNodeName.AutoSize = True
        Me.optHeadingFromNodeName.Checked = True
        Me.optHeadingFromNodeName.Location = New System.Drawing.Point(110, 380)
        Me.optHeadingFromNodeName.Name = "optHeadingFromNodeName"
        Me.optHeadingFromNodeName.Size = New System.Drawing.Size(82, 17)
        Me.optHeadingFromNodeName.TabIndex = 12
        Me.optHeadingFromNodeName.TabStop = True
        Me.optHeadingFromNodeName.Text = "Node Name"
        Me.optHeadingFromNodeName.UseVisualStyleBackColor = True
        '
        'optHeadingFromNodeDescription
        '
        Me.optHeadingFromNodeDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optHeadingFromNodeDescription.AutoSize = True
        Me.optHeadingFromNodeDescription.Location = New System.Drawing.Point(198, 380)
        Me.optHeadingFromNodeDescription.Name = "optHeadingFromNodeDescription"
        Me.optHeadingFromNodeDescription.Size = New System.Drawing.Size(107, 17)
        Me.optHeadingFromNodeDescription.TabIndex = 13
        Me.optHeadingFromNodeDescription.Text = "Node Description"
        Me.optHeadingFromNodeDescription.UseVisualStyleBackColor = True
        '
        'btnUpdateLogHeadingsFromDescriptions
        '
        Me.btnUpdateLogHeadingsFromDescriptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateLogHeadingsFromDescriptions.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdateLogHeadingsFromDescriptions.Location = New System.Drawing.Point(8, 220)
        Me.btnUpdateLogHeadingsFromDescriptions.Name = "btnUpdateLogHeadingsFromDescriptions"
        Me.btnUpdateLogHeadingsFromDescriptions.Size = New System.Drawing.Size(167, 20)
        Me.btnUpdateLogHeadingsFromDescriptions.TabIndex = 20
        Me.btnUpdateLogHeadingsFromDescriptions.Text = "Update Headings from Descriptions"
        '
        'frmReportSets
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(750, 442)
        Me.Controls.Add(Me.panButtons)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.panMain)
        Me.MinimumSize = New System.Drawing.Size(560, 400)
        Me.Name = "frmReportSets"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Define Reports"
        Me.panMain.ResumeLayout(False)
        Me.panTables.ResumeLayout(False)
        Me.panTables.PerformLayout()
        Me.panReports.ResumeLayout(False)
        Me.panReports.PerformLayout()
        Me.panRight.ResumeLayout(False)
        Me.panRight.PerformLayout()
        Me.panButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
