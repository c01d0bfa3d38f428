Namespace Forms.Report
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaPanelDawReportBlock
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node1")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Node0", New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.scrollpanelmain = New Aldenor.Controls.SwPanelScroll()
        Me.panelworking = New Aldenor.Controls.SwPanel()
        Me.panelvalue = New Aldenor.Controls.SwPanel()
        Me.panelmain = New Aldenor.Controls.SwPanel()
        Me.ucwdval = New Aldenor.Qt.UI.Report.VeltaLiaControlBlockWriteReportValue()
        Me.treeviewnode = New Aldenor.Qt.UI.Tree.VeltaLiaTreeView()
        Me.ucwdtable = New Aldenor.Qt.UI.Report.VeltaLiaControlBlockWriteReportTable()
        Me.ucwdword = New Aldenor.Qt.UI.Report.VeltaLiaControlBlockWriteReportWord()
        Me.panelheading = New Aldenor.Controls.SwPanel()
        Me.uclabelheading = New Aldenor.Controls.SwUserControlLabel()
        Me.scrollpanelmain.SuspendLayout()
        Me.panelworking.SuspendLayout()
        Me.panelvalue.SuspendLayout()
        Me.panelmain.SuspendLayout()
        Me.panelheading.SuspendLayout()
        Me.SuspendLayout()
        '
        'scrollpanelmain
        '
        Me.scrollpanelmain.AutoScroll = True
        Me.scrollpanelmain.Controls.Add(Me.panelworking)
        Me.scrollpanelmain.Controls.Add(Me.panelheading)
        Me.scrollpanelmain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scrollpanelmain.Location = New System.Drawing.Point(0, 0)
        Me.scrollpanelmain.Name = "scrollpanelmain"
        Me.scrollpanelmain.Panelresize = Nothing
        Me.scrollpanelmain.Size = New System.Drawing.Size(779, 363)
        Me.scrollpanelmain.TabIndex = 1
        Me.scrollpanelmain.Tag = "USER_CONTROL"
        '
        'panelworking
        '
        Me.panelworking.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelworking.Controls.Add(Me.panelvalue)
        Me.panelworking.Location = New System.Drawing.Point(7, 0)
        Me.panelworking.Name = "panelworking"
        Me.panelworking.Size = New System.Drawing.Size(329, 255)
        Me.panelworking.TabIndex = 2
        Me.panelworking.Tag = "USER_CONTROL"
        '
        'panelvalue
        '
        Me.panelvalue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelvalue.Controls.Add(Me.panelmain)
        Me.panelvalue.Location = New System.Drawing.Point(5, 3)
        Me.panelvalue.Name = "panelvalue"
        Me.panelvalue.Size = New System.Drawing.Size(308, 109)
        Me.panelvalue.TabIndex = 0
        Me.panelvalue.Tag = "USER_CONTROL"
        '
        'panelmain
        '
        Me.panelmain.Controls.Add(Me.ucwdval)
        Me.panelmain.Controls.Add(Me.treeviewnode)
        Me.panelmain.Controls.Add(Me.ucwdtable)
        Me.panelmain.Controls.Add(Me.ucwdword)
        Me.panelmain.Location = New System.Drawing.Point(4, 6)
        Me.panelmain.Name = "panelmain"
        Me.panelmain.Size = New System.Drawing.Size(298, 92)
        Me.panelmain.TabIndex = 10
        Me.panelmain.Tag = "USER_CONTROL"
        '
        'ucwdval
        '
        Me.ucwdval.DataMode = Aldenor.Qt.Node.Report.VeltaLiaNReportBlock.DataModeTypes.None
        Me.ucwdval.Location = New System.Drawing.Point(0, 289)
        Me.ucwdval.Name = "ucwdval"
        Me.ucwdval.QtNReportblock = Nothing
        Me.ucwdval.Size = New System.Drawing.Size(289, 83)
        Me.ucwdval.TabIndex = 13
        Me.ucwdval.Tag = "USER_CONTROL"
        '
        'treeviewnode
        '
        Me.treeviewnode.ImageIndex = 0
        Me.treeviewnode.Location = New System.Drawing.Point(4, 106)
        Me.treeviewnode.Name = "treeviewnode"
        TreeNode1.Name = "Node1"
        TreeNode1.Text = "Node1"
        TreeNode2.Name = "Node0"
        TreeNode2.Text = "Node0"
        Me.treeviewnode.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode2})
        Me.treeviewnode.SelectedImageIndex = 0
        Me.treeviewnode.Size = New System.Drawing.Size(271, 128)
        Me.treeviewnode.TabIndex = 12
        Me.treeviewnode.Tag = "USER_CONTROL"
        '
        'ucwdtable
        '
        Me.ucwdtable.AllowDrop = True
        Me.ucwdtable.BackColor = System.Drawing.Color.Silver
        Me.ucwdtable.DataMode = Aldenor.Qt.Node.Report.VeltaLiaNReportBlock.DataModeTypes.None
        Me.ucwdtable.Location = New System.Drawing.Point(2, 153)
        Me.ucwdtable.Name = "ucwdtable"
        Me.ucwdtable.QtNReportblock = Nothing
        Me.ucwdtable.Size = New System.Drawing.Size(289, 83)
        Me.ucwdtable.TabIndex = 14
        Me.ucwdtable.Tag = "USER_CONTROL"
        '
        'ucwdword
        '
        Me.ucwdword.AllowDrop = True
        Me.ucwdword.BackColor = System.Drawing.Color.Gray
        Me.ucwdword.DataMode = Aldenor.Qt.Node.Report.VeltaLiaNReportBlock.DataModeTypes.None
        Me.ucwdword.Location = New System.Drawing.Point(2, 68)
        Me.ucwdword.Name = "ucwdword"
        Me.ucwdword.QtNReportblock = Nothing
        Me.ucwdword.Size = New System.Drawing.Size(289, 83)
        Me.ucwdword.TabIndex = 15
        Me.ucwdword.Tag = "USER_CONTROL"
        '
        'panelheading
        '
        Me.panelheading.BackColor = System.Drawing.Color.Navy
        Me.panelheading.Controls.Add(Me.uclabelheading)
        Me.panelheading.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelheading.Location = New System.Drawing.Point(0, 0)
        Me.panelheading.Name = "panelheading"
        Me.panelheading.Size = New System.Drawing.Size(779, 57)
        Me.panelheading.TabIndex = 1
        Me.panelheading.Tag = "USER_CONTROL"
        '
        'uclabelheading
        '
        Me.uclabelheading.AllowDrop = True
        Me.uclabelheading.AutoSize = True
        Me.uclabelheading.BackColor = System.Drawing.Color.Gray
        Me.uclabelheading.Location = New System.Drawing.Point(0, 0)
        Me.uclabelheading.LockBackColor = System.Drawing.Color.WhiteSmoke
        Me.uclabelheading.Name = "uclabelheading"
        Me.uclabelheading.NodeProperty = Nothing
        Me.uclabelheading.NodeRelativeQtNode = Nothing
        Me.uclabelheading.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.uclabelheading.Size = New System.Drawing.Size(222, 17)
        Me.uclabelheading.TabIndex = 11
        Me.uclabelheading.Tag = "USER_CONTROL"
        '
        'VeltaLiaPanelDawReportBlock
        '
        Me.Controls.Add(Me.scrollpanelmain)
        Me.Name = "VeltaLiaPanelDawReportBlock"
        Me.Size = New System.Drawing.Size(779, 363)
        Me.scrollpanelmain.ResumeLayout(False)
        Me.panelworking.ResumeLayout(False)
        Me.panelvalue.ResumeLayout(False)
        Me.panelmain.ResumeLayout(False)
        Me.panelheading.ResumeLayout(False)
        Me.panelheading.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents scrollpanelmain As Controls.SwPanelScroll
    Private WithEvents panelworking As Controls.SwPanel
    Private WithEvents panelvalue As Controls.SwPanel
    Private WithEvents panelheading As Controls.SwPanel
    Private WithEvents uclabelheading As Controls.SwUserControlLabel
    Private WithEvents panelmain As Controls.SwPanel
    Private WithEvents treeviewnode As UI.Tree.VeltaLiaTreeView
    Private WithEvents ucwdval As UI.Report.VeltaLiaControlBlockWriteReportValue
    Private WithEvents ucwdtable As UI.Report.VeltaLiaControlBlockWriteReportTable
    Private WithEvents ucwdword As UI.Report.VeltaLiaControlBlockWriteReportWord
End Class
End Namespace
