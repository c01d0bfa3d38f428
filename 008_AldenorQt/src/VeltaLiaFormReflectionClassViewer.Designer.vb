<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormReflectionClassViewer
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
        Me.btnRunReport = New System.Windows.Forms.Button
        Me.tvClasses = New System.Windows.Forms.TreeView
        Me.btnLoadClasses = New System.Windows.Forms.Button
        Me.lvQtProperties = New System.Windows.Forms.ListView
        Me.colPropertyName = New System.Windows.Forms.ColumnHeader
        Me.colDxType = New System.Windows.Forms.ColumnHeader
        Me.colPropertyLabel = New System.Windows.Forms.ColumnHeader
        Me.chkShowVeltaLiaPrefix = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbpQtProperties = New System.Windows.Forms.TabPage
        Me.tbpPublicMethods = New System.Windows.Forms.TabPage
        Me.lvPublicMethods = New System.Windows.Forms.ListView
        Me.colMethodName = New System.Windows.Forms.ColumnHeader
        Me.colSignature = New System.Windows.Forms.ColumnHeader
        Me.tbpNetProperties = New System.Windows.Forms.TabPage
        Me.lvNetProperties = New System.Windows.Forms.ListView
        Me.colNetPropPropName = New System.Windows.Forms.ColumnHeader
        Me.colNetPropsSignature = New System.Windows.Forms.ColumnHeader
        Me.cbxRootClassName = New System.Windows.Forms.ComboBox
        Me.TabControl1.SuspendLayout()
        Me.tbpQtProperties.SuspendLayout()
        Me.tbpPublicMethods.SuspendLayout()
        Me.tbpNetProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnRunReport
        '
        Me.btnRunReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRunReport.Location = New System.Drawing.Point(730, 12)
        Me.btnRunReport.Name = "btnRunReport"
        Me.btnRunReport.Size = New System.Drawing.Size(75, 23)
        Me.btnRunReport.TabIndex = 0
        Me.btnRunReport.Text = "Run Report"
        Me.btnRunReport.UseVisualStyleBackColor = True
        '
        'tvClasses
        '
        Me.tvClasses.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvClasses.HideSelection = False
        Me.tvClasses.Location = New System.Drawing.Point(12, 39)
        Me.tvClasses.Name = "tvClasses"
        Me.tvClasses.Size = New System.Drawing.Size(310, 357)
        Me.tvClasses.TabIndex = 1
        '
        'btnLoadClasses
        '
        Me.btnLoadClasses.Location = New System.Drawing.Point(12, 10)
        Me.btnLoadClasses.Name = "btnLoadClasses"
        Me.btnLoadClasses.Size = New System.Drawing.Size(96, 23)
        Me.btnLoadClasses.TabIndex = 2
        Me.btnLoadClasses.Text = "Load Classes"
        Me.btnLoadClasses.UseVisualStyleBackColor = True
        '
        'lvQtProperties
        '
        Me.lvQtProperties.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPropertyName, Me.colDxType, Me.colPropertyLabel})
        Me.lvQtProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvQtProperties.FullRowSelect = True
        Me.lvQtProperties.Location = New System.Drawing.Point(3, 3)
        Me.lvQtProperties.Name = "lvQtProperties"
        Me.lvQtProperties.Size = New System.Drawing.Size(463, 325)
        Me.lvQtProperties.TabIndex = 3
        Me.lvQtProperties.UseCompatibleStateImageBehavior = False
        Me.lvQtProperties.View = System.Windows.Forms.View.Details
        '
        'colPropertyName
        '
        Me.colPropertyName.Text = "PropertyName"
        Me.colPropertyName.Width = 126
        '
        'colDxType
        '
        Me.colDxType.Text = "DxType"
        Me.colDxType.Width = 90
        '
        'colPropertyLabel
        '
        Me.colPropertyLabel.Text = "PropertyLabel"
        Me.colPropertyLabel.Width = 169
        '
        'chkShowVeltaLiaPrefix
        '
        Me.chkShowVeltaLiaPrefix.AutoSize = True
        Me.chkShowVeltaLiaPrefix.Location = New System.Drawing.Point(290, 12)
        Me.chkShowVeltaLiaPrefix.Name = "chkShowVeltaLiaPrefix"
        Me.chkShowVeltaLiaPrefix.Size = New System.Drawing.Size(111, 17)
        Me.chkShowVeltaLiaPrefix.TabIndex = 4
        Me.chkShowVeltaLiaPrefix.Text = "Show VeltaLia Prefix"
        Me.chkShowVeltaLiaPrefix.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpQtProperties)
        Me.TabControl1.Controls.Add(Me.tbpPublicMethods)
        Me.TabControl1.Controls.Add(Me.tbpNetProperties)
        Me.TabControl1.Location = New System.Drawing.Point(328, 39)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(477, 357)
        Me.TabControl1.TabIndex = 5
        '
        'tbpQtProperties
        '
        Me.tbpQtProperties.Controls.Add(Me.lvQtProperties)
        Me.tbpQtProperties.Location = New System.Drawing.Point(4, 22)
        Me.tbpQtProperties.Name = "tbpQtProperties"
        Me.tbpQtProperties.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpQtProperties.Size = New System.Drawing.Size(469, 331)
        Me.tbpQtProperties.TabIndex = 0
        Me.tbpQtProperties.Text = "Qt Properties"
        Me.tbpQtProperties.UseVisualStyleBackColor = True
        '
        'tbpPublicMethods
        '
        Me.tbpPublicMethods.Controls.Add(Me.lvPublicMethods)
        Me.tbpPublicMethods.Location = New System.Drawing.Point(4, 22)
        Me.tbpPublicMethods.Name = "tbpPublicMethods"
        Me.tbpPublicMethods.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpPublicMethods.Size = New System.Drawing.Size(469, 331)
        Me.tbpPublicMethods.TabIndex = 1
        Me.tbpPublicMethods.Text = "Public Methods"
        Me.tbpPublicMethods.UseVisualStyleBackColor = True
        '
        'lvPublicMethods
        '
        Me.lvPublicMethods.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMethodName, Me.colSignature})
        Me.lvPublicMethods.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPublicMethods.FullRowSelect = True
        Me.lvPublicMethods.Location = New System.Drawing.Point(3, 3)
        Me.lvPublicMethods.Name = "lvPublicMethods"
        Me.lvPublicMethods.Size = New System.Drawing.Size(463, 325)
        Me.lvPublicMethods.TabIndex = 4
        Me.lvPublicMethods.UseCompatibleStateImageBehavior = False
        Me.lvPublicMethods.View = System.Windows.Forms.View.Details
        '
        'colMethodName
        '
        Me.colMethodName.Text = "Method Name"
        Me.colMethodName.Width = 137
        '
        'colSignature
        '
        Me.colSignature.Text = "Signature"
        Me.colSignature.Width = 90
        '
        'tbpNetProperties
        '
        Me.tbpNetProperties.Controls.Add(Me.lvNetProperties)
        Me.tbpNetProperties.Location = New System.Drawing.Point(4, 22)
        Me.tbpNetProperties.Name = "tbpNetProperties"
        Me.tbpNetProperties.Size = New System.Drawing.Size(469, 331)
        Me.tbpNetProperties.TabIndex = 2
        Me.tbpNetProperties.Text = ".NET Properties"
        Me.tbpNetProperties.UseVisualStyleBackColor = True
        '
        'lvNetProperties
        '
        Me.lvNetProperties.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colNetPropPropName, Me.colNetPropsSignature})
        Me.lvNetProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvNetProperties.FullRowSelect = True
        Me.lvNetProperties.Location = New System.Drawing.Point(0, 0)
        Me.lvNetProperties.Name = "lvNetProperties"
        Me.lvNetProperties.Size = New System.Drawing.Size(469, 331)
        Me.lvNetProperties.TabIndex = 5
        Me.lvNetProperties.UseCompatibleStateImageBehavior = False
        Me.lvNetProperties.View = System.Windows.Forms.View.Details
        '
        'colNetPropPropName
        '
        Me.colNetPropPropName.Text = "Property Name"
        Me.colNetPropPropName.Width = 137
        '
        'colNetPropsSignature
        '
        Me.colNetPropsSignature.Text = "Signature"
        Me.colNetPropsSignature.Width = 90
        '
        'cbxRootClassName
        '
        Me.cbxRootClassName.FormattingEnabled = True
        Me.cbxRootClassName.Location = New System.Drawing.Point(114, 12)
        Me.cbxRootClassName.Name = "cbxRootClassName"
        Me.cbxRootClassName.Size = New System.Drawing.Size(121, 21)
        Me.cbxRootClassName.TabIndex = 6
        '
        'VeltaLiaFormReflectionClassViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(817, 408)
        Me.Controls.Add(Me.cbxRootClassName)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.chkShowVeltaLiaPrefix)
        Me.Controls.Add(Me.btnLoadClasses)
        Me.Controls.Add(Me.tvClasses)
        Me.Controls.Add(Me.btnRunReport)
        Me.Name = "VeltaLiaFormReflectionClassViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "QtClass Documenter"
        Me.TabControl1.ResumeLayout(False)
        Me.tbpQtProperties.ResumeLayout(False)
        Me.tbpPublicMethods.ResumeLayout(False)
        Me.tbpNetProperties.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnRunReport As System.Windows.Forms.Button
    Friend WithEvents tvClasses As System.Windows.Forms.TreeView
    Friend WithEvents btnLoadClasses As System.Windows.Forms.Button
    Friend WithEvents lvQtProperties As System.Windows.Forms.ListView
    Friend WithEvents colPropertyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDxType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPropertyLabel As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkShowVeltaLiaPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbpQtProperties As System.Windows.Forms.TabPage
    Friend WithEvents tbpPublicMethods As System.Windows.Forms.TabPage
    Friend WithEvents lvPublicMethods As System.Windows.Forms.ListView
    Friend WithEvents colMethodName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSignature As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbpNetProperties As System.Windows.Forms.TabPage
    Friend WithEvents lvNetProperties As System.Windows.Forms.ListView
    Friend WithEvents colNetPropPropName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colNetPropsSignature As System.Windows.Forms.ColumnHeader
    Friend WithEvents cbxRootClassName As System.Windows.Forms.ComboBox

End Class
