Namespace Node.Engineering
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctPoints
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
        Me.scPoints = New System.Windows.Forms.SplitContainer
        Me.VeltaLiaBorderPanel1 = New Aldenor.Qt.VeltaLiaBorderPanel
        Me.btnAddPoint = New System.Windows.Forms.Button
        Me.uctPointsDataGridView = New Aldenor.Qt.Node.Engineering.VeltaLiaUctPointsDataGridView
        Me.nudTypicalOf = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkRecursive = New System.Windows.Forms.CheckBox
        Me.VeltaLiaBorderPanel2 = New Aldenor.Qt.VeltaLiaBorderPanel
        Me.grpPointCounts = New System.Windows.Forms.GroupBox
        Me.uctPointCountsSummary = New Aldenor.Qt.VeltaLiaUctPointsSummary
        Me.scPoints.Panel1.SuspendLayout()
        Me.scPoints.Panel2.SuspendLayout()
        Me.scPoints.SuspendLayout()
        Me.VeltaLiaBorderPanel1.SuspendLayout()
        CType(Me.nudTypicalOf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VeltaLiaBorderPanel2.SuspendLayout()
        Me.grpPointCounts.SuspendLayout()
        Me.SuspendLayout()
        '
        'scPoints
        '
        Me.scPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scPoints.Location = New System.Drawing.Point(0, 0)
        Me.scPoints.Name = "scPoints"
        Me.scPoints.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scPoints.Panel1
        '
        Me.scPoints.Panel1.Controls.Add(Me.VeltaLiaBorderPanel1)
        '
        'scPoints.Panel2
        '
        Me.scPoints.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.scPoints.Panel2.Controls.Add(Me.VeltaLiaBorderPanel2)
        Me.scPoints.Size = New System.Drawing.Size(669, 600)
        Me.scPoints.SplitterDistance = 287
        Me.scPoints.TabIndex = 0
        '
        'VeltaLiaBorderPanel1
        '
        Me.VeltaLiaBorderPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.btnAddPoint)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.uctPointsDataGridView)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.nudTypicalOf)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.Label1)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.chkRecursive)
        Me.VeltaLiaBorderPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VeltaLiaBorderPanel1.Location = New System.Drawing.Point(0, 0)
        Me.VeltaLiaBorderPanel1.Name = "VeltaLiaBorderPanel1"
        Me.VeltaLiaBorderPanel1.Size = New System.Drawing.Size(669, 287)
        Me.VeltaLiaBorderPanel1.TabIndex = 0
        '
        'btnAddPoint
        '
        Me.btnAddPoint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddPoint.Location = New System.Drawing.Point(3, 260)
        Me.btnAddPoint.Name = "btnAddPoint"
        Me.btnAddPoint.Size = New System.Drawing.Size(75, 23)
        Me.btnAddPoint.TabIndex = 9
        Me.btnAddPoint.Text = "Add Point"
        Me.btnAddPoint.UseVisualStyleBackColor = True
        '
        'uctPointsDataGridView
        '
        Me.uctPointsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.uctPointsDataGridView.EngineeringNode = Nothing
        Me.uctPointsDataGridView.IncludeChildPoints = False
        Me.uctPointsDataGridView.Location = New System.Drawing.Point(3, 29)
        Me.uctPointsDataGridView.Name = "uctPointsDataGridView"
        Me.uctPointsDataGridView.PointManager = Nothing
        Me.uctPointsDataGridView.PzConnection = Nothing
        Me.uctPointsDataGridView.Size = New System.Drawing.Size(663, 225)
        Me.uctPointsDataGridView.TabIndex = 8
        '
        'nudTypicalOf
        '
        Me.nudTypicalOf.Location = New System.Drawing.Point(71, 3)
        Me.nudTypicalOf.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudTypicalOf.Name = "nudTypicalOf"
        Me.nudTypicalOf.Size = New System.Drawing.Size(62, 20)
        Me.nudTypicalOf.TabIndex = 7
        Me.nudTypicalOf.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Typical Of:"
        '
        'chkRecursive
        '
        Me.chkRecursive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRecursive.AutoSize = True
        Me.chkRecursive.Location = New System.Drawing.Point(481, 4)
        Me.chkRecursive.Name = "chkRecursive"
        Me.chkRecursive.Size = New System.Drawing.Size(185, 17)
        Me.chkRecursive.TabIndex = 5
        Me.chkRecursive.Text = "Also Show Points from Child Items"
        Me.chkRecursive.UseVisualStyleBackColor = True
        '
        'VeltaLiaBorderPanel2
        '
        Me.VeltaLiaBorderPanel2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VeltaLiaBorderPanel2.Controls.Add(Me.grpPointCounts)
        Me.VeltaLiaBorderPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VeltaLiaBorderPanel2.Location = New System.Drawing.Point(0, 0)
        Me.VeltaLiaBorderPanel2.Name = "VeltaLiaBorderPanel2"
        Me.VeltaLiaBorderPanel2.Size = New System.Drawing.Size(669, 309)
        Me.VeltaLiaBorderPanel2.TabIndex = 0
        '
        'grpPointCounts
        '
        Me.grpPointCounts.Controls.Add(Me.uctPointCountsSummary)
        Me.grpPointCounts.Location = New System.Drawing.Point(5, 5)
        Me.grpPointCounts.Name = "grpPointCounts"
        Me.grpPointCounts.Size = New System.Drawing.Size(254, 287)
        Me.grpPointCounts.TabIndex = 0
        Me.grpPointCounts.TabStop = False
        Me.grpPointCounts.Text = "Point Counts"
        '
        'uctPointCountsSummary
        '
        Me.uctPointCountsSummary.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uctPointCountsSummary.EngineeringNode = Nothing
        Me.uctPointCountsSummary.IncludeChildren = False
        Me.uctPointCountsSummary.Location = New System.Drawing.Point(6, 34)
        Me.uctPointCountsSummary.Name = "uctPointCountsSummary"
        Me.uctPointCountsSummary.Size = New System.Drawing.Size(242, 247)
        Me.uctPointCountsSummary.TabIndex = 0
        '
        'VeltaLiaTabPageUctPoints
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.scPoints)
        Me.Name = "VeltaLiaTabPageUctPoints"
        Me.Size = New System.Drawing.Size(669, 600)
        Me.scPoints.Panel1.ResumeLayout(False)
        Me.scPoints.Panel2.ResumeLayout(False)
        Me.scPoints.ResumeLayout(False)
        Me.VeltaLiaBorderPanel1.ResumeLayout(False)
        Me.VeltaLiaBorderPanel1.PerformLayout()
        CType(Me.nudTypicalOf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VeltaLiaBorderPanel2.ResumeLayout(False)
        Me.grpPointCounts.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents scPoints As System.Windows.Forms.SplitContainer
    Friend WithEvents VeltaLiaBorderPanel1 As Aldenor.Qt.VeltaLiaBorderPanel
    Friend WithEvents VeltaLiaBorderPanel2 As Aldenor.Qt.VeltaLiaBorderPanel
    Friend WithEvents nudTypicalOf As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkRecursive As System.Windows.Forms.CheckBox
    Friend WithEvents uctPointsDataGridView As Aldenor.Qt.Node.Engineering.VeltaLiaUctPointsDataGridView
    Friend WithEvents btnAddPoint As System.Windows.Forms.Button
    Friend WithEvents grpPointCounts As System.Windows.Forms.GroupBox
    Friend WithEvents uctPointCountsSummary As Aldenor.Qt.VeltaLiaUctPointsSummary
End Class
End Namespace
