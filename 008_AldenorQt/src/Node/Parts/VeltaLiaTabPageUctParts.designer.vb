Namespace Node.Parts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctParts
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
    Me.scParts = New System.Windows.Forms.SplitContainer()
    Me.VeltaLiaBorderPanel1 = New Aldenor.Qt.VeltaLiaBorderPanel()
    Me.btnAddNewPart = New System.Windows.Forms.Button()
    Me.nudTypicalOf = New System.Windows.Forms.NumericUpDown()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.chkRecursive = New System.Windows.Forms.CheckBox()
    Me.uctPartsDataGridView = New Aldenor.Qt.Node.Parts.VeltaLiaUctPartsDataGridView()
    Me.VeltaLiaBorderPanel3 = New Aldenor.Qt.VeltaLiaBorderPanel()
    Me.uctDsPartFindAny = New Aldenor.Qt.VeltaLiaUctDsPartFindAny()
    Me.scParts.Panel1.SuspendLayout()
    Me.scParts.Panel2.SuspendLayout()
    Me.scParts.SuspendLayout()
    Me.VeltaLiaBorderPanel1.SuspendLayout()
    CType(Me.nudTypicalOf, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.VeltaLiaBorderPanel3.SuspendLayout()
    Me.SuspendLayout()
    '
    'scParts
    '
    Me.scParts.Dock = System.Windows.Forms.DockStyle.Fill
    Me.scParts.Location = New System.Drawing.Point(0, 0)
    Me.scParts.Name = "scParts"
    Me.scParts.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'scParts.Panel1
    '
    Me.scParts.Panel1.Controls.Add(Me.VeltaLiaBorderPanel1)
    '
    'scParts.Panel2
    '
    Me.scParts.Panel2.Controls.Add(Me.VeltaLiaBorderPanel3)
    Me.scParts.Size = New System.Drawing.Size(542, 642)
    Me.scParts.SplitterDistance = 253
    Me.scParts.TabIndex = 0
    '
    'VeltaLiaBorderPanel1
    '
    Me.VeltaLiaBorderPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
    Me.VeltaLiaBorderPanel1.Controls.Add(Me.btnAddNewPart)
    Me.VeltaLiaBorderPanel1.Controls.Add(Me.nudTypicalOf)
    Me.VeltaLiaBorderPanel1.Controls.Add(Me.Label1)
    Me.VeltaLiaBorderPanel1.Controls.Add(Me.chkRecursive)
    Me.VeltaLiaBorderPanel1.Controls.Add(Me.uctPartsDataGridView)
    Me.VeltaLiaBorderPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.VeltaLiaBorderPanel1.Location = New System.Drawing.Point(0, 0)
    Me.VeltaLiaBorderPanel1.Name = "VeltaLiaBorderPanel1"
    Me.VeltaLiaBorderPanel1.Size = New System.Drawing.Size(542, 253)
    Me.VeltaLiaBorderPanel1.TabIndex = 0
    '
    'btnAddNewPart
    '
    Me.btnAddNewPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnAddNewPart.Location = New System.Drawing.Point(3, 227)
    Me.btnAddNewPart.Name = "btnAddNewPart"
    Me.btnAddNewPart.Size = New System.Drawing.Size(126, 23)
    Me.btnAddNewPart.TabIndex = 5
    Me.btnAddNewPart.Text = "Add New Part/Labor"
    Me.btnAddNewPart.UseVisualStyleBackColor = True
    '
    'nudTypicalOf
    '
    Me.nudTypicalOf.Location = New System.Drawing.Point(67, 6)
    Me.nudTypicalOf.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
    Me.nudTypicalOf.Name = "nudTypicalOf"
    Me.nudTypicalOf.Size = New System.Drawing.Size(62, 20)
    Me.nudTypicalOf.TabIndex = 4
    Me.nudTypicalOf.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(3, 8)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(58, 13)
    Me.Label1.TabIndex = 3
    Me.Label1.Text = "Typical Of:"
    '
    'chkRecursive
    '
    Me.chkRecursive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.chkRecursive.AutoSize = True
    Me.chkRecursive.Location = New System.Drawing.Point(357, 7)
    Me.chkRecursive.Name = "chkRecursive"
    Me.chkRecursive.Size = New System.Drawing.Size(180, 17)
    Me.chkRecursive.TabIndex = 2
    Me.chkRecursive.Text = "Also Show Parts from Child Items"
    Me.chkRecursive.UseVisualStyleBackColor = True
    '
    'uctPartsDataGridView
    '
    Me.uctPartsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.uctPartsDataGridView.IncludeChildParts = False
    Me.uctPartsDataGridView.Location = New System.Drawing.Point(3, 30)
    Me.uctPartsDataGridView.Name = "uctPartsDataGridView"
    Me.uctPartsDataGridView.PartManager = Nothing
    Me.uctPartsDataGridView.Size = New System.Drawing.Size(536, 191)
    Me.uctPartsDataGridView.TabIndex = 0
    '
    'VeltaLiaBorderPanel3
    '
    Me.VeltaLiaBorderPanel3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
    Me.VeltaLiaBorderPanel3.Controls.Add(Me.uctDsPartFindAny)
    Me.VeltaLiaBorderPanel3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.VeltaLiaBorderPanel3.Location = New System.Drawing.Point(0, 0)
    Me.VeltaLiaBorderPanel3.Name = "VeltaLiaBorderPanel3"
    Me.VeltaLiaBorderPanel3.Size = New System.Drawing.Size(542, 385)
    Me.VeltaLiaBorderPanel3.TabIndex = 0
    '
    'uctDsPartFindAny
    '
    Me.uctDsPartFindAny.BrowsePartsOnly = False
    Me.uctDsPartFindAny.DataGridIncrementalSearchWrapper = Nothing
    Me.uctDsPartFindAny.DbPartProps = Nothing
    Me.uctDsPartFindAny.DbParts = Nothing
    Me.uctDsPartFindAny.Dock = System.Windows.Forms.DockStyle.Fill
    Me.uctDsPartFindAny.DsGlobals = Nothing
    Me.uctDsPartFindAny.EnableOkButton = True
    Me.uctDsPartFindAny.FixedPropertyValues = Nothing
    Me.uctDsPartFindAny.Initializing = True
    Me.uctDsPartFindAny.Location = New System.Drawing.Point(0, 0)
    Me.uctDsPartFindAny.Name = "uctDsPartFindAny"
    Me.uctDsPartFindAny.OkButtonVisible = True
    Me.uctDsPartFindAny.ScheduleManagerForm = Nothing
    Me.uctDsPartFindAny.Shape = Nothing
    Me.uctDsPartFindAny.Size = New System.Drawing.Size(542, 385)
    Me.uctDsPartFindAny.TabIndex = 0
    '
    'VeltaLiaTabPageUctParts
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.scParts)
    Me.Name = "VeltaLiaTabPageUctParts"
    Me.Size = New System.Drawing.Size(542, 642)
    Me.scParts.Panel1.ResumeLayout(False)
    Me.scParts.Panel2.ResumeLayout(False)
    Me.scParts.ResumeLayout(False)
    Me.VeltaLiaBorderPanel1.ResumeLayout(False)
    Me.VeltaLiaBorderPanel1.PerformLayout()
    CType(Me.nudTypicalOf, System.ComponentModel.ISupportInitialize).EndInit()
    Me.VeltaLiaBorderPanel3.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents scParts As System.Windows.Forms.SplitContainer
  Friend WithEvents uctPartsDataGridView As Aldenor.Qt.Node.Parts.VeltaLiaUctPartsDataGridView
  Friend WithEvents VeltaLiaBorderPanel1 As Aldenor.Qt.VeltaLiaBorderPanel
  Friend WithEvents VeltaLiaBorderPanel3 As Aldenor.Qt.VeltaLiaBorderPanel
  Friend WithEvents chkRecursive As System.Windows.Forms.CheckBox
  Friend WithEvents uctDsPartFindAny As Aldenor.Qt.VeltaLiaUctDsPartFindAny
  Friend WithEvents nudTypicalOf As System.Windows.Forms.NumericUpDown
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents btnAddNewPart As System.Windows.Forms.Button

End Class
End Namespace
