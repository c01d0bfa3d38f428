<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctExpensesTravel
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.nudTravelOneWayHours = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.nudTravelSpeed = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.nudTravelDistanceToJobSite = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.grpTravelParameters = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtOtherCostsPerRoundTrip = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtParkingPerRoundTrip = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtTollsPerRoundTrip = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtCostPerMile = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnViewEstimateModel = New System.Windows.Forms.Button
        Me.grpTravelCostByLaborCodes = New System.Windows.Forms.GroupBox
        Me.dgvTravelCostsByLaborCode = New System.Windows.Forms.DataGridView
        Me.txtRoundTripCost = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.grpTravelExpense = New System.Windows.Forms.GroupBox
        Me.txtOtherExpenseDescription = New System.Windows.Forms.TextBox
        Me.txtOtherExpenseCost = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtTotalHotel = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtCostOfHotelStay = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtNumberHotelStays = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtOtherExpensesTotal = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtTotal = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtLaborTravelTotal = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        CType(Me.nudTravelOneWayHours, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTravelSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTravelDistanceToJobSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTravelParameters.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpTravelCostByLaborCodes.SuspendLayout()
        CType(Me.dgvTravelCostsByLaborCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTravelExpense.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(217, 28)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "miles"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(217, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(27, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "mph"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(217, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "hrs"
        '
        'nudTravelOneWayHours
        '
        Me.nudTravelOneWayHours.DecimalPlaces = 1
        Me.nudTravelOneWayHours.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudTravelOneWayHours.Location = New System.Drawing.Point(131, 78)
        Me.nudTravelOneWayHours.Name = "nudTravelOneWayHours"
        Me.nudTravelOneWayHours.Size = New System.Drawing.Size(80, 20)
        Me.nudTravelOneWayHours.TabIndex = 7
        Me.nudTravelOneWayHours.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Travel Time (one-way):"
        '
        'nudTravelSpeed
        '
        Me.nudTravelSpeed.Location = New System.Drawing.Point(131, 52)
        Me.nudTravelSpeed.Name = "nudTravelSpeed"
        Me.nudTravelSpeed.Size = New System.Drawing.Size(80, 20)
        Me.nudTravelSpeed.TabIndex = 4
        Me.nudTravelSpeed.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(117, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Average Travel Speed:"
        '
        'nudTravelDistanceToJobSite
        '
        Me.nudTravelDistanceToJobSite.Location = New System.Drawing.Point(131, 26)
        Me.nudTravelDistanceToJobSite.Name = "nudTravelDistanceToJobSite"
        Me.nudTravelDistanceToJobSite.Size = New System.Drawing.Size(80, 20)
        Me.nudTravelDistanceToJobSite.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Distance to Job Site:"
        '
        'grpTravelParameters
        '
        Me.grpTravelParameters.Controls.Add(Me.Label2)
        Me.grpTravelParameters.Controls.Add(Me.Label7)
        Me.grpTravelParameters.Controls.Add(Me.nudTravelDistanceToJobSite)
        Me.grpTravelParameters.Controls.Add(Me.Label6)
        Me.grpTravelParameters.Controls.Add(Me.Label3)
        Me.grpTravelParameters.Controls.Add(Me.Label5)
        Me.grpTravelParameters.Controls.Add(Me.nudTravelSpeed)
        Me.grpTravelParameters.Controls.Add(Me.nudTravelOneWayHours)
        Me.grpTravelParameters.Controls.Add(Me.Label4)
        Me.grpTravelParameters.Location = New System.Drawing.Point(11, 46)
        Me.grpTravelParameters.Name = "grpTravelParameters"
        Me.grpTravelParameters.Size = New System.Drawing.Size(266, 128)
        Me.grpTravelParameters.TabIndex = 1
        Me.grpTravelParameters.TabStop = False
        Me.grpTravelParameters.Text = "Travel Parameters"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtOtherCostsPerRoundTrip)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txtParkingPerRoundTrip)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtTollsPerRoundTrip)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtCostPerMile)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(283, 46)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(163, 128)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Costs Per Round Trip"
        '
        'txtOtherCostsPerRoundTrip
        '
        Me.txtOtherCostsPerRoundTrip.Location = New System.Drawing.Point(77, 103)
        Me.txtOtherCostsPerRoundTrip.Name = "txtOtherCostsPerRoundTrip"
        Me.txtOtherCostsPerRoundTrip.Size = New System.Drawing.Size(68, 20)
        Me.txtOtherCostsPerRoundTrip.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(35, 106)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(36, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Other:"
        '
        'txtParkingPerRoundTrip
        '
        Me.txtParkingPerRoundTrip.Location = New System.Drawing.Point(77, 77)
        Me.txtParkingPerRoundTrip.Name = "txtParkingPerRoundTrip"
        Me.txtParkingPerRoundTrip.Size = New System.Drawing.Size(68, 20)
        Me.txtParkingPerRoundTrip.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(25, 80)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(46, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Parking:"
        '
        'txtTollsPerRoundTrip
        '
        Me.txtTollsPerRoundTrip.Location = New System.Drawing.Point(77, 51)
        Me.txtTollsPerRoundTrip.Name = "txtTollsPerRoundTrip"
        Me.txtTollsPerRoundTrip.Size = New System.Drawing.Size(68, 20)
        Me.txtTollsPerRoundTrip.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(39, 54)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Tolls:"
        '
        'txtCostPerMile
        '
        Me.txtCostPerMile.Location = New System.Drawing.Point(77, 25)
        Me.txtCostPerMile.Name = "txtCostPerMile"
        Me.txtCostPerMile.Size = New System.Drawing.Size(68, 20)
        Me.txtCostPerMile.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "$ per mile:"
        '
        'btnViewEstimateModel
        '
        Me.btnViewEstimateModel.Location = New System.Drawing.Point(11, 17)
        Me.btnViewEstimateModel.Name = "btnViewEstimateModel"
        Me.btnViewEstimateModel.Size = New System.Drawing.Size(105, 23)
        Me.btnViewEstimateModel.TabIndex = 0
        Me.btnViewEstimateModel.Text = "Estimate Model..."
        Me.btnViewEstimateModel.UseVisualStyleBackColor = True
        '
        'grpTravelCostByLaborCodes
        '
        Me.grpTravelCostByLaborCodes.Controls.Add(Me.dgvTravelCostsByLaborCode)
        Me.grpTravelCostByLaborCodes.Location = New System.Drawing.Point(11, 225)
        Me.grpTravelCostByLaborCodes.Name = "grpTravelCostByLaborCodes"
        Me.grpTravelCostByLaborCodes.Size = New System.Drawing.Size(435, 199)
        Me.grpTravelCostByLaborCodes.TabIndex = 5
        Me.grpTravelCostByLaborCodes.TabStop = False
        Me.grpTravelCostByLaborCodes.Text = "Travel Costs By Labor Code"
        '
        'dgvTravelCostsByLaborCode
        '
        Me.dgvTravelCostsByLaborCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvTravelCostsByLaborCode.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvTravelCostsByLaborCode.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvTravelCostsByLaborCode.Location = New System.Drawing.Point(6, 27)
        Me.dgvTravelCostsByLaborCode.Name = "dgvTravelCostsByLaborCode"
        Me.dgvTravelCostsByLaborCode.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvTravelCostsByLaborCode.Size = New System.Drawing.Size(423, 166)
        Me.dgvTravelCostsByLaborCode.TabIndex = 0
        '
        'txtRoundTripCost
        '
        Me.txtRoundTripCost.Location = New System.Drawing.Point(360, 180)
        Me.txtRoundTripCost.Name = "txtRoundTripCost"
        Me.txtRoundTripCost.ReadOnly = True
        Me.txtRoundTripCost.Size = New System.Drawing.Size(68, 20)
        Me.txtRoundTripCost.TabIndex = 4
        Me.txtRoundTripCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(269, 183)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(87, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "Round Trip Cost:"
        '
        'grpTravelExpense
        '
        Me.grpTravelExpense.Controls.Add(Me.txtOtherExpenseDescription)
        Me.grpTravelExpense.Controls.Add(Me.txtOtherExpenseCost)
        Me.grpTravelExpense.Controls.Add(Me.Label12)
        Me.grpTravelExpense.Controls.Add(Me.txtTotalHotel)
        Me.grpTravelExpense.Controls.Add(Me.Label13)
        Me.grpTravelExpense.Controls.Add(Me.txtCostOfHotelStay)
        Me.grpTravelExpense.Controls.Add(Me.Label14)
        Me.grpTravelExpense.Controls.Add(Me.txtNumberHotelStays)
        Me.grpTravelExpense.Controls.Add(Me.Label15)
        Me.grpTravelExpense.Location = New System.Drawing.Point(11, 430)
        Me.grpTravelExpense.Name = "grpTravelExpense"
        Me.grpTravelExpense.Size = New System.Drawing.Size(224, 128)
        Me.grpTravelExpense.TabIndex = 6
        Me.grpTravelExpense.TabStop = False
        Me.grpTravelExpense.Text = "Other Expenses"
        '
        'txtOtherExpenseDescription
        '
        Me.txtOtherExpenseDescription.Location = New System.Drawing.Point(50, 102)
        Me.txtOtherExpenseDescription.Name = "txtOtherExpenseDescription"
        Me.txtOtherExpenseDescription.Size = New System.Drawing.Size(87, 20)
        Me.txtOtherExpenseDescription.TabIndex = 7
        '
        'txtOtherExpenseCost
        '
        Me.txtOtherExpenseCost.Location = New System.Drawing.Point(143, 102)
        Me.txtOtherExpenseCost.Name = "txtOtherExpenseCost"
        Me.txtOtherExpenseCost.Size = New System.Drawing.Size(68, 20)
        Me.txtOtherExpenseCost.TabIndex = 8
        Me.txtOtherExpenseCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 105)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(36, 13)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Other:"
        '
        'txtTotalHotel
        '
        Me.txtTotalHotel.Location = New System.Drawing.Point(143, 77)
        Me.txtTotalHotel.Name = "txtTotalHotel"
        Me.txtTotalHotel.ReadOnly = True
        Me.txtTotalHotel.Size = New System.Drawing.Size(68, 20)
        Me.txtTotalHotel.TabIndex = 5
        Me.txtTotalHotel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(75, 80)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(62, 13)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Total Hotel:"
        '
        'txtCostOfHotelStay
        '
        Me.txtCostOfHotelStay.Location = New System.Drawing.Point(143, 51)
        Me.txtCostOfHotelStay.Name = "txtCostOfHotelStay"
        Me.txtCostOfHotelStay.Size = New System.Drawing.Size(68, 20)
        Me.txtCostOfHotelStay.TabIndex = 3
        Me.txtCostOfHotelStay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(63, 54)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(74, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Cost Per Stay:"
        '
        'txtNumberHotelStays
        '
        Me.txtNumberHotelStays.Location = New System.Drawing.Point(143, 25)
        Me.txtNumberHotelStays.Name = "txtNumberHotelStays"
        Me.txtNumberHotelStays.Size = New System.Drawing.Size(68, 20)
        Me.txtNumberHotelStays.TabIndex = 1
        Me.txtNumberHotelStays.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(21, 28)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(116, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Number of Hotel Stays:"
        '
        'txtOtherExpensesTotal
        '
        Me.txtOtherExpensesTotal.Location = New System.Drawing.Point(360, 456)
        Me.txtOtherExpensesTotal.Name = "txtOtherExpensesTotal"
        Me.txtOtherExpensesTotal.ReadOnly = True
        Me.txtOtherExpensesTotal.Size = New System.Drawing.Size(80, 20)
        Me.txtOtherExpensesTotal.TabIndex = 10
        Me.txtOtherExpensesTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(242, 459)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(112, 13)
        Me.Label16.TabIndex = 9
        Me.Label16.Text = "Other Expenses Total:"
        '
        'txtTotal
        '
        Me.txtTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotal.Location = New System.Drawing.Point(360, 482)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.ReadOnly = True
        Me.txtTotal.Size = New System.Drawing.Size(80, 20)
        Me.txtTotal.TabIndex = 12
        Me.txtTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(314, 484)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(40, 13)
        Me.Label17.TabIndex = 11
        Me.Label17.Text = "Total:"
        '
        'txtLaborTravelTotal
        '
        Me.txtLaborTravelTotal.Location = New System.Drawing.Point(360, 430)
        Me.txtLaborTravelTotal.Name = "txtLaborTravelTotal"
        Me.txtLaborTravelTotal.ReadOnly = True
        Me.txtLaborTravelTotal.Size = New System.Drawing.Size(80, 20)
        Me.txtLaborTravelTotal.TabIndex = 8
        Me.txtLaborTravelTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(257, 433)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(97, 13)
        Me.Label18.TabIndex = 7
        Me.Label18.Text = "Labor Travel Total:"
        '
        'VeltaLiaUctExpensesTravel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtLaborTravelTotal)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtTotal)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.txtOtherExpensesTotal)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.grpTravelExpense)
        Me.Controls.Add(Me.txtRoundTripCost)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.grpTravelCostByLaborCodes)
        Me.Controls.Add(Me.btnViewEstimateModel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpTravelParameters)
        Me.Name = "VeltaLiaUctExpensesTravel"
        Me.Size = New System.Drawing.Size(713, 616)
        CType(Me.nudTravelOneWayHours, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTravelSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTravelDistanceToJobSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTravelParameters.ResumeLayout(False)
        Me.grpTravelParameters.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpTravelCostByLaborCodes.ResumeLayout(False)
        CType(Me.dgvTravelCostsByLaborCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTravelExpense.ResumeLayout(False)
        Me.grpTravelExpense.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nudTravelOneWayHours As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nudTravelSpeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudTravelDistanceToJobSite As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grpTravelParameters As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtOtherCostsPerRoundTrip As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtParkingPerRoundTrip As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtTollsPerRoundTrip As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtCostPerMile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnViewEstimateModel As System.Windows.Forms.Button
    Friend WithEvents grpTravelCostByLaborCodes As System.Windows.Forms.GroupBox
    Friend WithEvents dgvTravelCostsByLaborCode As System.Windows.Forms.DataGridView
    Friend WithEvents txtRoundTripCost As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents grpTravelExpense As System.Windows.Forms.GroupBox
    Friend WithEvents txtOtherExpenseCost As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtTotalHotel As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtCostOfHotelStay As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtNumberHotelStays As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtOtherExpenseDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtOtherExpensesTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtLaborTravelTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
End Class
