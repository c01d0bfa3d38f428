Namespace Node.Engineering
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctPointsDataGridView
    Inherits System.Windows.Forms.UserControl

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
        Me.dgvPoints = New System.Windows.Forms.DataGridView
        Me.colDelete = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colPointType = New Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
        Me.colSoftwareTag = New Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
        Me.colDescription = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLocation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colNotTypical = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colDevicePoint = New Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
        Me.colControllerPoint = New Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
        Me.colIoType = New Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
        Me.colIsAlarm = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colIsTrended = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colIsOnGui = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colUnitsIndex = New Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
        Me.colActiveText = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colInactiveText = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgvPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvPoints
        '
        Me.dgvPoints.AllowUserToDeleteRows = False
        Me.dgvPoints.AllowUserToResizeColumns = False
        Me.dgvPoints.AllowUserToResizeRows = False
        Me.dgvPoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPoints.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDelete, Me.colPointType, Me.colSoftwareTag, Me.colDescription, Me.colLocation, Me.colNotTypical, Me.colDevicePoint, Me.colControllerPoint, Me.colIoType, Me.colIsAlarm, Me.colIsTrended, Me.colIsOnGui, Me.colUnitsIndex, Me.colActiveText, Me.colInactiveText})
        Me.dgvPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvPoints.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvPoints.Location = New System.Drawing.Point(0, 0)
        Me.dgvPoints.Name = "dgvPoints"
        Me.dgvPoints.RowHeadersVisible = False
        Me.dgvPoints.Size = New System.Drawing.Size(629, 292)
        Me.dgvPoints.TabIndex = 0
        '
        'colDelete
        '
        Me.colDelete.HeaderText = ""
        Me.colDelete.Name = "colDelete"
        Me.colDelete.ReadOnly = True
        Me.colDelete.Text = "Del"
        Me.colDelete.UseColumnTextForButtonValue = True
        '
        'colPointType
        '
        Me.colPointType.AllowCustomValues = False
        Me.colPointType.DataPropertyName = "PointType"
        Me.colPointType.EmptyDataValue = ""
        Me.colPointType.HeaderText = "Type"
        Me.colPointType.Name = "colPointType"
        '
        'colSoftwareTag
        '
        Me.colSoftwareTag.AllowCustomValues = True
        Me.colSoftwareTag.DataPropertyName = "SoftwareTag"
        Me.colSoftwareTag.EmptyDataValue = ""
        Me.colSoftwareTag.HeaderText = "Software Tag"
        Me.colSoftwareTag.Name = "colSoftwareTag"
        '
        'colDescription
        '
        Me.colDescription.DataPropertyName = "Description"
        Me.colDescription.HeaderText = "Description"
        Me.colDescription.Name = "colDescription"
        '
        'colLocation
        '
        Me.colLocation.DataPropertyName = "TempRelativePath"
        Me.colLocation.HeaderText = "Location"
        Me.colLocation.Name = "colLocation"
        Me.colLocation.ReadOnly = True
        '
        'colNotTypical
        '
        Me.colNotTypical.DataPropertyName = "IsNotTypical"
        Me.colNotTypical.HeaderText = "Not Typical"
        Me.colNotTypical.Name = "colNotTypical"
        '
        'colDevicePoint
        '
        Me.colDevicePoint.AllowCustomValues = False
        Me.colDevicePoint.DataPropertyName = "FieldDeviceDataValue"
        Me.colDevicePoint.EmptyDataValue = ""
        Me.colDevicePoint.HeaderText = "Device Point"
        Me.colDevicePoint.Name = "colDevicePoint"
        '
        'colControllerPoint
        '
        Me.colControllerPoint.AllowCustomValues = False
        Me.colControllerPoint.DataPropertyName = "ControllerDataValue"
        Me.colControllerPoint.EmptyDataValue = ""
        Me.colControllerPoint.HeaderText = "Controller Point"
        Me.colControllerPoint.Name = "colControllerPoint"
        '
        'colIoType
        '
        Me.colIoType.AllowCustomValues = False
        Me.colIoType.DataPropertyName = "IoType"
        Me.colIoType.EmptyDataValue = ""
        Me.colIoType.HeaderText = "I/O Type"
        Me.colIoType.Name = "colIoType"
        Me.colIoType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colIoType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colIsAlarm
        '
        Me.colIsAlarm.DataPropertyName = "IsAlarm"
        Me.colIsAlarm.HeaderText = "Alarm?"
        Me.colIsAlarm.Name = "colIsAlarm"
        '
        'colIsTrended
        '
        Me.colIsTrended.DataPropertyName = "IsTrended"
        Me.colIsTrended.HeaderText = "Trended?"
        Me.colIsTrended.Name = "colIsTrended"
        '
        'colIsOnGui
        '
        Me.colIsOnGui.DataPropertyName = "IsOnGui"
        Me.colIsOnGui.HeaderText = "On GUI?"
        Me.colIsOnGui.Name = "colIsOnGui"
        '
        'colUnitsIndex
        '
        Me.colUnitsIndex.AllowCustomValues = False
        Me.colUnitsIndex.DataPropertyName = "UnitsIndex"
        Me.colUnitsIndex.EmptyDataValue = ""
        Me.colUnitsIndex.HeaderText = "Units"
        Me.colUnitsIndex.Name = "colUnitsIndex"
        '
        'colActiveText
        '
        Me.colActiveText.DataPropertyName = "ActiveText"
        Me.colActiveText.HeaderText = "Active Text"
        Me.colActiveText.Name = "colActiveText"
        '
        'colInactiveText
        '
        Me.colInactiveText.DataPropertyName = "InactiveText"
        Me.colInactiveText.HeaderText = "Inactive Text"
        Me.colInactiveText.Name = "colInactiveText"
        '
        'VeltaLiaUctPointsDataGridView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgvPoints)
        Me.Name = "VeltaLiaUctPointsDataGridView"
        Me.Size = New System.Drawing.Size(629, 292)
        CType(Me.dgvPoints, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvPoints As System.Windows.Forms.DataGridView
    Friend WithEvents colDelete As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colPointType As Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
    Friend WithEvents colSoftwareTag As Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
    Friend WithEvents colDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNotTypical As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDevicePoint As Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
    Friend WithEvents colControllerPoint As Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
    Friend WithEvents colIoType As Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
    Friend WithEvents colIsAlarm As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colIsTrended As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colIsOnGui As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colUnitsIndex As Aldenor.Windows.Forms.SwDataGridViewComboBoxColumn
    Friend WithEvents colActiveText As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colInactiveText As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
